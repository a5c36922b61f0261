' Builds and runs a settings panel for system-wide options held in NT.Sistema. These options are
' database band colours, seed and guide link, logo type, a welcome page with two buttons and five
' boxes, per-group data limits and a list of video entries. The constructor lays out the vertical
' grid rows and keeps references to them in fields and in QuadriBenvenuto. CaricaSettaggi must
' then be called to create the two table grids' columns and copy NT.Sistema values into grids and
' rows, and Salva reads everything back, persists it through NT and refreshes the main form. Image
' upload handlers store logo and welcome images through DB.InserisciFile under fixed gguidrif keys
' (logo1, welcome, welcome1 to welcome5), which load, save and the zip export all rely on.
Imports DevExpress.XtraVerticalGrid.Rows
Imports System.ComponentModel
Imports DevExpress.XtraEditors.Repository
Imports NCalc
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraVerticalGrid.Events
Imports DevExpress.XtraEditors.Controls
Imports MoonSharp.Interpreter
Imports DevExpress.XtraGrid.Columns
Imports Ionic.Zip
Imports Newtonsoft.Json.Linq
Imports System.IO
Imports DevExpress.XtraGrid.Views.Grid

Friend Class CEditorSettaggiLANVEBEX
    Implements IOpzioni
    ''' <summary>
    ''' Set by any cell change in VGridControl2 and cleared only at the end of a successful Salva;
    ''' MODATT combines it with CTabella1's own flag.
    ''' </summary>
    Private _MODATT As Boolean = False
    ''' <summary>
    ''' Reports pending changes when either this panel's flag or the limits table's flag is set;
    ''' CTabella2's flag is not consulted here.
    ''' </summary>
    Public ReadOnly Property MODATT As Boolean Implements IOpzioni.MODATT
        Get
            If _MODATT = True Or CTabella1.MODATT Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Five lists, one per welcome box, each holding that box's nine EditorRows in field-code order
    ''' 1 to 9; a list's position plus one equals the box number in each row's Tag(0), and
    ''' CaricaSettaggi and Salva walk it to map rows to the box JSON keys.
    ''' </summary>
    Private QuadriBenvenuto As New List(Of List(Of Object))
    ''' <summary>
    ''' Welcome-page rows created in the constructor and kept as fields so CaricaSettaggi can fill
    ''' them from NT.Sistema and Salva can read them back into the same members.
    ''' </summary>
    Private ColoreSfondoBenvenuto As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Private TitoloBenvenuto As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Private ColoreTitoloBenvenuto As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Private DescrizioneBenvenuto As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Private ColoreDescrizioneBenvenuto As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Private TestoPulsanteBenvenuto As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Private TestoPulsanteBenvenuto2 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Private AzionePulsanteBenvenuto As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Private AzionePulsanteBenvenuto2 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Private ParametroPulsanteBenvenuto As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Private ParametroPulsanteBenvenuto2 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Private ColorePulsanteBenvenuto As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Private ColorePulsanteBenvenuto2 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Private ColoreTestoPulsanteBenvenuto As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Private ColoreTestoPulsanteBenvenuto2 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Private VisualizzaBenvenuto As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Private BloccaVisualizzaBenvenuto As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Private IndiceImmagineBenvenuto As DevExpress.XtraVerticalGrid.Rows.EditorRow

    ''' <summary>
    ''' Display name and bit value pairs for the checked combo columns of the video table. The
    ''' values are distinct powers of two (plus 0 for Nothing), so any set of checked names sums to
    ''' a unique number, which CreaStringaValori and EstraiBitWise convert in both directions.
    ''' </summary>
    Private Sistemi As New List(Of Object())
    Private Dispositivi As New List(Of Object())
    Private Eventi As New List(Of Object())

    ''' <summary>
    ''' Uploads an image for one welcome box from the icon combo's extra button. Buttons without a
    ''' Tag are ignored, so only the glyph button added in the constructor (Tag "0") starts an
    ''' upload. The box number comes from the focused row's Tag(0), set to 1..5 in the constructor,
    ''' so box 3's image is stored with gguidrif welcome3 and a file name like welcome3.png.
    ''' </summary>
    Public Sub BottoneImmagine(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        If IsNothing(e.Button.Tag) Then Exit Sub

        Dim FileOperazione As New OpenFileDialog
        FileOperazione.Filter = NT.TR("IMAGEFILELOAD")
        FileOperazione.Title = NT.TR("SELECTIMAGEOFLOAD")
        FileOperazione.FileName = ""

        If FileOperazione.ShowDialog = System.Windows.Forms.DialogResult.OK And FileOperazione.FileName <> "" Then
            ' The bytes are decoded into an Image before storing, so a file that is not a readable
            ' image raises here instead of being passed to DB.InserisciFile.
            Dim bytesImmagine() As Byte = My.Computer.FileSystem.ReadAllBytes(FileOperazione.FileName)
            Dim img As Image = Image.FromStream(New System.IO.MemoryStream(bytesImmagine))
            Dim candidato As Integer = VGridControl2.FocusedRow.Tag(0)
            'le immagini in fase di upload possono essere solo quelle nuove (e quelle esistenti già riapplicate)
            Dim percorso As CPocketSell.DatPercorsoFile = NT.SmontaPercorso(FileOperazione.FileName)
            ' The folder "*welcome*" and the welcome-plus-number key are the same pair
            ' CaricaSettaggi probes with DB.RecuperaFile to decide whether a box shows the image
            ' marker.
            If Not DB.InserisciFile(NT.Sistema, "*welcome*", "welcome" & candidato.ToString, "welcome" & candidato.ToString & "." & percorso.EstensioneFile, img, CDati.CTEMPFile.TipoFile.Immagine, NT.NTID, Errore) = True Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            Else
                ' The "*" plus translated IMAGE text is the marker Salva turns into icon code 0
                ' for this box.
                VGridControl2.FocusedRow.Properties.Value = "*" & NT.TR("IMAGE")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Exports the stored logo and welcome images to a zip file chosen by the user. Rows of lo_file
    ''' are looked up by gguidrif to get each image's stored file name, and the bytes come from
    ''' DB.RecuperaFile; an image is skipped when no lo_file row matches or no bytes come back. The
    ''' archive is only written by the final Save, so when nothing was added the user gets an error
    ''' and no file appears.
    ''' </summary>
    Public Sub SalvaImmagineBenvenuto(sender As Object, e As EventArgs)
        ' apre un file dialog
        Dim salvaImmagini As New SaveFileDialog()
        salvaImmagini.Filter = "File Zip (*.zip)|*.zip"
        salvaImmagini.Title = "Save file Welcome"
        salvaImmagini.CheckPathExists = True
        salvaImmagini.FileName = "welcome_image.zip"

        Dim salva As DialogResult = salvaImmagini.ShowDialog
        ' prende il file e lo verifica per il tipo
        If salvaImmagini.FileName = "" Or Not salva = DialogResult.OK Then Exit Sub

        'crea il file zip
        Dim zip As New ZipFile

        Dim imageSalvata As Boolean = False

        ' One query loads the whole lo_file table; the Select calls below filter it in memory by
        ' gguidrif, and only the first matching row's filename is used as the entry name.
        Dim tabellafile As DataTable = NT.Sistema.Tabella("SELECT gguidrif,gguid,tid,uta,ut,arc,filename,tablename FROM lo_file")
        Dim datarows As DataRow()
        Dim bytesimage As Byte()

        ' logo
        datarows = tabellafile.Select("gguidrif='logo1'")
        If datarows.Count > 0 Then
            'recupera il file
            bytesimage = DB.RecuperaFile(NT.Sistema, "*logo*", "logo1")
            If Not IsNothing(bytesimage) Then
                ' DotNetZip rejects a second entry with the same name, so an image whose stored
                ' file name is already in the archive is not added again but still counts as
                ' saved.
                If zip.ContainsEntry(datarows(0).Item("filename")) = False Then
                    zip.AddEntry(datarows(0).Item("filename"), bytesimage)
                End If
                imageSalvata = True
            End If
        End If

        ' welcome, welcome1 ... welcome5
        Dim gguidMod2 As String = ""
        ' Walks the six welcome keys: r = 1 is the main welcome image uploaded by
        ' BottoneImmagineBenvenuto, r = 2..6 are the per-box images welcome1..welcome5 uploaded by
        ' BottoneImmagine.
        For r = 1 To 6
            Select Case r
                Case 1
                    gguidMod2 = "welcome"
                Case 2
                    gguidMod2 = "welcome1"
                Case 3
                    gguidMod2 = "welcome2"
                Case 4
                    gguidMod2 = "welcome3"
                Case 5
                    gguidMod2 = "welcome4"
                Case 6
                    gguidMod2 = "welcome5"
            End Select
            datarows = tabellafile.Select("gguidrif='" & gguidMod2 & "'")
            If datarows.Count > 0 Then
                'recupera il file
                bytesimage = DB.RecuperaFile(NT.Sistema, "*welcome*", gguidMod2)
                If Not IsNothing(bytesimage) Then
                    If zip.ContainsEntry(datarows(0).Item("filename")) = False Then
                        zip.AddEntry(datarows(0).Item("filename"), bytesimage)
                    End If
                    imageSalvata = True
                End If
            End If
        Next

        ' imageSalvata is set whenever bytes were found, duplicates included, so this branch runs
        ' only when none of the seven keys had a stored file.
        If Not imageSalvata Then
            FM.VisualizzaErrore("No images available")
            Exit Sub
        End If

        zip.Save(salvaImmagini.FileName)

    End Sub

    ''' <summary>
    ''' Uploads the main welcome image from the hyperlink row. Unlike the per-box upload there is no
    ''' box number in the key or file name, and the row's text is left as the link caption instead
    ''' of switching to an image marker.
    ''' </summary>
    Public Sub BottoneImmagineBenvenuto(ByVal sender As Object, ByVal e As EventArgs)

        Dim FileOperazione As New OpenFileDialog
        FileOperazione.Filter = NT.TR("IMAGEFILELOAD")
        FileOperazione.Title = NT.TR("SELECTIMAGEOFLOAD")
        FileOperazione.FileName = ""

        If FileOperazione.ShowDialog = System.Windows.Forms.DialogResult.OK And FileOperazione.FileName <> "" Then
            Dim bytesImmagine() As Byte = My.Computer.FileSystem.ReadAllBytes(FileOperazione.FileName)
            Dim img As Image = Image.FromStream(New System.IO.MemoryStream(bytesImmagine))
            ' modifico il file esistente o ne creo uno nuovo. devo sempre creare un file con gguidrif "welcome"
            Dim percorso As CPocketSell.DatPercorsoFile = NT.SmontaPercorso(FileOperazione.FileName)
            If Not DB.InserisciFile(NT.Sistema, "*welcome*", "welcome", "welcome" & "." & percorso.EstensioneFile, img, CDati.CTEMPFile.TipoFile.Immagine, NT.NTID, Errore) = True Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the fixed layout. This covers grid options for both table controls, combo item lists
    ''' from DB, the welcome rows with default values, two button categories, the download link and
    ''' five box sections, then captions, visibility of the seed row and the bit-flag lists. No
    ''' saved values are loaded here; CaricaSettaggi does that afterwards.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
        VGridControl2.Margin = (New Padding(10, 10, 10, 7))

        ' Without DB only the designer layout and margin are applied; everything below reads DB
        ' members for combo items and default values.
        If IsNothing(DB) Then Exit Sub

        ' Column moving, resizing, filtering and sorting are turned off on both tables, so their
        ' row order stays as loaded.
        CTabella1.VisualizzaBottoniSettaggi = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False

        CTabella2.VisualizzaBottoniSettaggi = False
        CTabella2.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella2.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
        CTabella2.VistaGriglia.OptionsCustomization.AllowFilter = False
        CTabella2.VistaGriglia.OptionsCustomization.AllowSort = False

        ' The two logo-type labels; Salva compares row4's value with the translated STANDARD text
        ' to pick TipoLogo 0 or 1, so both places must use the same translation key.
        RepositoryItemComboBox4.Items.Add(NT.TR("STANDARD"))
        RepositoryItemComboBox4.Items.Add(NT.TR("IMAGE"))

        row4.Properties.Value = NT.TR("STANDARD")
        row5.Properties.Caption = NT.TR("LINKLOGO")

        ' popola le repository

        Dim potenzialichiaviicona As New List(Of String)(DB.TipiIconeMenu.Keys)
        For Each potenzialechiave In potenzialichiaviicona
            RepositoryItemComboBox1.Items.Add(DB.TipiIconeMenu(potenzialechiave)(0))
        Next

        For Each azione In DB.ElencoAzioniBenvenuto
            RepositoryItemComboBox2.Items.Add(azione)
        Next

        For Each tipoimm In DB.ImmaginiBenvenuto
            RepositoryItemComboBox3.Items.Add(tipoimm(0))
        Next

        ' Both check rows start True and the colour rows start with fixed colours; these are
        ' placeholders until CaricaSettaggi overwrites them from NT.Sistema.
        VisualizzaBenvenuto = New EditorRow
        VisualizzaBenvenuto.Height = 25
        VisualizzaBenvenuto.Properties.Caption = NT.TR("ENABLE")
        VisualizzaBenvenuto.Properties.RowEdit = RepositoryItemCheckEdit1
        VisualizzaBenvenuto.Properties.Value = True
        category1.ChildRows.Add(VisualizzaBenvenuto)

        BloccaVisualizzaBenvenuto = New EditorRow
        BloccaVisualizzaBenvenuto.Height = 25
        BloccaVisualizzaBenvenuto.Properties.Caption = NT.TR("FREEZEWELCOME")
        BloccaVisualizzaBenvenuto.Properties.RowEdit = RepositoryItemCheckEdit1
        BloccaVisualizzaBenvenuto.Properties.Value = True
        category1.ChildRows.Add(BloccaVisualizzaBenvenuto)

        ColoreSfondoBenvenuto = New EditorRow
        ColoreSfondoBenvenuto.Height = 25
        ColoreSfondoBenvenuto.Properties.Caption = NT.TR("BACKCOLORCOLOR")
        ColoreSfondoBenvenuto.Properties.RowEdit = RepositoryItemColorPickEdit1
        ColoreSfondoBenvenuto.Properties.Value = Color.White
        category1.ChildRows.Add(ColoreSfondoBenvenuto)

        IndiceImmagineBenvenuto = New EditorRow
        IndiceImmagineBenvenuto.Height = 25
        IndiceImmagineBenvenuto.Properties.Caption = NT.TR("IMAGE")

        '---------------------------------------------------
        Dim hyperLink As New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        IndiceImmagineBenvenuto.Properties.RowEdit = hyperLink
        IndiceImmagineBenvenuto.Properties.Value = NT.TR("IMPOST")
        AddHandler hyperLink.Click, AddressOf BottoneImmagineBenvenuto

        ' This glyph button is the one later added to RepositoryItemComboBox1; its Tag "0" is what
        ' lets BottoneImmagine past its Tag check.
        Dim bottoneHL As New EditorButton
        bottoneHL.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph
        bottoneHL.Tag = "0"

        ' Buttons of RepositoryItemComboBox3 also route to the per-box upload, which reads the box
        ' number from the focused row's Tag.
        AddHandler RepositoryItemComboBox3.ButtonClick, AddressOf BottoneImmagine


        '-------------------------------------------------
        category1.ChildRows.Add(IndiceImmagineBenvenuto)

        TitoloBenvenuto = New EditorRow
        TitoloBenvenuto.Height = 25
        TitoloBenvenuto.Properties.Caption = NT.TR("TITLE")
        TitoloBenvenuto.Properties.Value = ""
        category1.ChildRows.Add(TitoloBenvenuto)

        ColoreTitoloBenvenuto = New EditorRow
        ColoreTitoloBenvenuto.Height = 25
        ColoreTitoloBenvenuto.Properties.Caption = NT.TR("COLORTITLE")
        ColoreTitoloBenvenuto.Properties.RowEdit = RepositoryItemColorPickEdit1
        ColoreTitoloBenvenuto.Properties.Value = Color.Black
        category1.ChildRows.Add(ColoreTitoloBenvenuto)

        DescrizioneBenvenuto = New EditorRow
        DescrizioneBenvenuto.Height = 60
        DescrizioneBenvenuto.Properties.Caption = NT.TR("DESCRIPTION")
        DescrizioneBenvenuto.Properties.Value = ""
        DescrizioneBenvenuto.Properties.RowEdit = RepositoryItemMemoEdit1
        category1.ChildRows.Add(DescrizioneBenvenuto)

        ColoreDescrizioneBenvenuto = New EditorRow
        ColoreDescrizioneBenvenuto.Height = 25
        ColoreDescrizioneBenvenuto.Properties.Caption = NT.TR("COLORDESCRIPTION")
        ColoreDescrizioneBenvenuto.Properties.RowEdit = RepositoryItemColorPickEdit1
        ColoreDescrizioneBenvenuto.Properties.Value = Color.Black
        category1.ChildRows.Add(ColoreDescrizioneBenvenuto)

        ' The Button 1 and Button 2 categories start expanded and receive their rows further down.
        Dim categoryBNV1 As New CategoryRow
        categoryBNV1.Height = 25
        categoryBNV1.Properties.Caption = NT.TR("BUTTON") & " 1"
        categoryBNV1.Expanded = True
        category1.ChildRows.Add(categoryBNV1)

        Dim categoryBNV2 As New CategoryRow
        categoryBNV2.Height = 25
        categoryBNV2.Properties.Caption = NT.TR("BUTTON") & " 2"
        categoryBNV2.Expanded = True
        category1.ChildRows.Add(categoryBNV2)


        ' Link row whose click runs the zip export of all stored images.
        Dim DoMDe2 As New EditorRow
        DoMDe2.Height = 25
        DoMDe2.Properties.Caption = "Download image welcome"
        Dim hyperLink2 As New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        DoMDe2.Properties.RowEdit = hyperLink2
        DoMDe2.Properties.Value = NT.TR("SAVE")
        ' handler
        AddHandler hyperLink2.Click, AddressOf SalvaImmagineBenvenuto
        category1.ChildRows.Add(DoMDe2)


        TestoPulsanteBenvenuto = New EditorRow
        TestoPulsanteBenvenuto.Height = 25
        TestoPulsanteBenvenuto.Properties.Caption = NT.TR("BUTTONTEXT")
        TestoPulsanteBenvenuto.Properties.Value = ""

        categoryBNV1.ChildRows.Add(TestoPulsanteBenvenuto)

        AzionePulsanteBenvenuto = New EditorRow
        AzionePulsanteBenvenuto.Height = 25
        AzionePulsanteBenvenuto.Properties.Caption = NT.TR("ACTION")
        AzionePulsanteBenvenuto.Properties.RowEdit = RepositoryItemComboBox2
        ' Action rows show entry text from DB.ElencoAzioniBenvenuto; Salva converts it back to an
        ' index with ElencoAzioniBenvenutoTONumero, and CaricaSettaggi indexes the list with the
        ' stored number.
        AzionePulsanteBenvenuto.Properties.Value = DB.ElencoAzioniBenvenuto(0)

        categoryBNV1.ChildRows.Add(AzionePulsanteBenvenuto)

        ParametroPulsanteBenvenuto = New EditorRow
        ParametroPulsanteBenvenuto.Height = 25
        ParametroPulsanteBenvenuto.Properties.Caption = NT.TR("PARAMETER2")
        ParametroPulsanteBenvenuto.Properties.Value = ""

        categoryBNV1.ChildRows.Add(ParametroPulsanteBenvenuto)

        ColorePulsanteBenvenuto = New EditorRow
        ColorePulsanteBenvenuto.Height = 25
        ColorePulsanteBenvenuto.Properties.Caption = NT.TR("BUTTONCOLOR")
        ColorePulsanteBenvenuto.Properties.RowEdit = RepositoryItemColorPickEdit1
        ColorePulsanteBenvenuto.Properties.Value = Color.Black

        categoryBNV1.ChildRows.Add(ColorePulsanteBenvenuto)

        ColoreTestoPulsanteBenvenuto = New EditorRow
        ColoreTestoPulsanteBenvenuto.Height = 25
        ColoreTestoPulsanteBenvenuto.Properties.Caption = NT.TR("BUTTONTEXTCOLOR")
        ColoreTestoPulsanteBenvenuto.Properties.RowEdit = RepositoryItemColorPickEdit1
        ColoreTestoPulsanteBenvenuto.Properties.Value = Color.White

        categoryBNV1.ChildRows.Add(ColoreTestoPulsanteBenvenuto)

        TestoPulsanteBenvenuto2 = New EditorRow
        TestoPulsanteBenvenuto2.Height = 25
        TestoPulsanteBenvenuto2.Properties.Caption = NT.TR("BUTTONTEXT")
        TestoPulsanteBenvenuto2.Properties.Value = ""

        categoryBNV2.ChildRows.Add(TestoPulsanteBenvenuto2)

        AzionePulsanteBenvenuto2 = New EditorRow
        AzionePulsanteBenvenuto2.Height = 25
        AzionePulsanteBenvenuto2.Properties.Caption = NT.TR("ACTION")
        AzionePulsanteBenvenuto2.Properties.RowEdit = RepositoryItemComboBox2
        AzionePulsanteBenvenuto2.Properties.Value = DB.ElencoAzioniBenvenuto(0)

        categoryBNV2.ChildRows.Add(AzionePulsanteBenvenuto2)

        ParametroPulsanteBenvenuto2 = New EditorRow
        ParametroPulsanteBenvenuto2.Height = 25
        ParametroPulsanteBenvenuto2.Properties.Caption = NT.TR("PARAMETER2")
        ParametroPulsanteBenvenuto2.Properties.Value = ""

        categoryBNV2.ChildRows.Add(ParametroPulsanteBenvenuto2)

        ColorePulsanteBenvenuto2 = New EditorRow
        ColorePulsanteBenvenuto2.Height = 25
        ColorePulsanteBenvenuto2.Properties.Caption = NT.TR("BUTTONCOLOR")
        ColorePulsanteBenvenuto2.Properties.RowEdit = RepositoryItemColorPickEdit1
        ColorePulsanteBenvenuto2.Properties.Value = Color.Black

        categoryBNV2.ChildRows.Add(ColorePulsanteBenvenuto2)

        ColoreTestoPulsanteBenvenuto2 = New EditorRow
        ColoreTestoPulsanteBenvenuto2.Height = 25
        ColoreTestoPulsanteBenvenuto2.Properties.Caption = NT.TR("BUTTONTEXTCOLOR")
        ColoreTestoPulsanteBenvenuto2.Properties.RowEdit = RepositoryItemColorPickEdit1
        ColoreTestoPulsanteBenvenuto2.Properties.Value = Color.White

        categoryBNV2.ChildRows.Add(ColoreTestoPulsanteBenvenuto2)


        ' bottone apri nuova immagine
        Dim bottoneHL2 As New EditorButton
        bottoneHL2.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph
        bottoneHL2.Tag = "0"
        ' Adds the glyph button to the icon combo shared by all five box icon rows, so each icon
        ' row gets an image-upload button next to its dropdown.
        RepositoryItemComboBox1.Buttons.Add(bottoneHL)
        ' codice gestione click
        AddHandler RepositoryItemComboBox1.ButtonClick, AddressOf BottoneImmagine


        ' Builds five boxes. Each gets a BOX i category row followed by nine EditorRows added
        ' directly to category1, so the category acts as a header rather than a parent. Every
        ' row's Tag is {i, code}: i is the 1-based box number used for the welcomeN image key, and
        ' the code string 1..9 is what CaricaSettaggi and Salva switch on to map the row to JSON
        ' keys T, D, I, A, P, LG, LV, LGM and LVM.
        For i = 1 To 5

            Dim categoryBNV As New CategoryRow
            categoryBNV.Height = 25
            categoryBNV.Properties.Caption = NT.TR("BOX") & " " & i
            category1.ChildRows.Add(categoryBNV)

            Dim quadro As New List(Of Object)

            Dim TitoloMenu As New DevExpress.XtraVerticalGrid.Rows.EditorRow
            TitoloMenu.Height = 25
            TitoloMenu.Properties.Caption = NT.TR("TITLE")
            TitoloMenu.Properties.Value = ""
            TitoloMenu.Tag = {i, "1"}
            category1.ChildRows.Add(TitoloMenu)
            quadro.Add(TitoloMenu)


            Dim DescrizioneMenu As New DevExpress.XtraVerticalGrid.Rows.EditorRow
            DescrizioneMenu.Height = 25
            DescrizioneMenu.Properties.Caption = NT.TR("DESCRIPTION")
            DescrizioneMenu.Properties.Value = ""
            DescrizioneMenu.Tag = {i, "2"}
            category1.ChildRows.Add(DescrizioneMenu)
            quadro.Add(DescrizioneMenu)

            Dim IconaMenu As New DevExpress.XtraVerticalGrid.Rows.EditorRow
            IconaMenu.Height = 25
            IconaMenu.Properties.Caption = NT.TR("ICON")
            IconaMenu.Properties.RowEdit = RepositoryItemComboBox1
            ' Icon and action rows start on the first entry of their lists until a load replaces
            ' them.
            IconaMenu.Properties.Value = DB.TipiIconeMenu(0)(0)
            IconaMenu.Tag = {i, "3"}
            category1.ChildRows.Add(IconaMenu)
            quadro.Add(IconaMenu)

            Dim PercorsoMenu As New DevExpress.XtraVerticalGrid.Rows.EditorRow
            PercorsoMenu.Height = 25
            PercorsoMenu.Properties.Caption = NT.TR("ACTION")
            PercorsoMenu.Properties.RowEdit = RepositoryItemComboBox2
            PercorsoMenu.Properties.Value = DB.ElencoAzioniBenvenuto(0)
            PercorsoMenu.Tag = {i, "4"}
            category1.ChildRows.Add(PercorsoMenu)
            quadro.Add(PercorsoMenu)

            Dim ParametroMenu As New DevExpress.XtraVerticalGrid.Rows.EditorRow
            ParametroMenu.Height = 25
            ParametroMenu.Properties.Caption = NT.TR("PARAMETER2")
            ParametroMenu.Properties.Value = ""
            ParametroMenu.Tag = {i, "5"}
            category1.ChildRows.Add(ParametroMenu)
            quadro.Add(ParametroMenu)

            Dim LinkGuidaMenu As New DevExpress.XtraVerticalGrid.Rows.EditorRow
            LinkGuidaMenu.Height = 25
            LinkGuidaMenu.Properties.Caption = NT.TR("LINKGUIDE")
            LinkGuidaMenu.Properties.Value = ""
            LinkGuidaMenu.Tag = {i, "6"}
            category1.ChildRows.Add(LinkGuidaMenu)
            quadro.Add(LinkGuidaMenu)
            ' The four link rows are loaded and saved with the box like the others but are hidden
            ' from the user.
            LinkGuidaMenu.Visible = False

            Dim LinkVideoMenu As New DevExpress.XtraVerticalGrid.Rows.EditorRow
            LinkVideoMenu.Height = 25
            LinkVideoMenu.Properties.Caption = NT.TR("LINKVIDEO")
            LinkVideoMenu.Properties.Value = ""
            LinkVideoMenu.Tag = {i, "7"}
            category1.ChildRows.Add(LinkVideoMenu)
            quadro.Add(LinkVideoMenu)
            LinkVideoMenu.Visible = False

            Dim LinkGuidaMobileMenu As New DevExpress.XtraVerticalGrid.Rows.EditorRow
            LinkGuidaMobileMenu.Height = 25
            LinkGuidaMobileMenu.Properties.Caption = NT.TR("LINKGUIDEMOBILE")
            LinkGuidaMobileMenu.Properties.Value = ""
            LinkGuidaMobileMenu.Tag = {i, "8"}
            category1.ChildRows.Add(LinkGuidaMobileMenu)
            quadro.Add(LinkGuidaMobileMenu)
            LinkGuidaMobileMenu.Visible = False

            Dim LinkVideoMobileMenu As New DevExpress.XtraVerticalGrid.Rows.EditorRow
            LinkVideoMobileMenu.Height = 25
            LinkVideoMobileMenu.Properties.Caption = NT.TR("LINKVIDEOMOBILE")
            LinkVideoMobileMenu.Properties.Value = ""
            LinkVideoMobileMenu.Tag = {i, "9"}
            category1.ChildRows.Add(LinkVideoMobileMenu)
            quadro.Add(LinkVideoMobileMenu)
            LinkVideoMobileMenu.Visible = False

            ' QuadriBenvenuto(0) is box 1, matching the order of NT.Sistema.BoxBenvenuto during
            ' load and save.
            QuadriBenvenuto.Add(quadro)
        Next


        Me.BackColor = NT.ColoreSfondo
        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        CTabella1.Sfondo = NT.ColoreSfondo

        row.Properties.Caption = NT.TR("COLORFODB")
        row3.Properties.Caption = NT.TR("")
        category.Properties.Caption = NT.TR("DBSETTINGS")
        row1.Properties.Caption = NT.TR("SEED")
        row2.Properties.Caption = NT.TR("LINKGUIDE")
        category1.Properties.Caption = NT.TR("WELCOME")

        Label1.Text = NT.TR("LIMITFREEVERSION")
        Label2.Text = NT.TR("SETTINGS")

        ' The seed row is hidden unless NT.SuperU or NT.SuperW is set, and it is read-only
        ' whenever NT.SuperW is set, so it is editable only for SuperU without SuperW.
        If Not NT.SuperU And Not NT.SuperW Then
            row1.Visible = False
        End If

        If NT.SuperW Then
            row1.Properties.ReadOnly = True
        End If

        ' 0 columns for customers view
        TableLayoutPanel1.ColumnStyles(1).Width = 0

        ' Bit values 1, 2, 4, 8 (and 1 to 256 for events) let several choices share one number.
        ' Nothing (0) never passes a bit test, so CreaStringaValori never outputs it and
        ' EstraiBitWise adds nothing for it.
        Sistemi.Add({"Nothing", 0})
        Sistemi.Add({"Windows", 1})
        Sistemi.Add({"Android", 2})
        Sistemi.Add({"Apple", 4})
        Sistemi.Add({"Web", 8})

        Dispositivi.Add({"Nothing", 0})
        Dispositivi.Add({"Desktop", 1})
        Dispositivi.Add({"Telephone", 2})
        Dispositivi.Add({"Tablet", 4})

        Eventi.Add({"Nothing", 0})
        Eventi.Add({"New", 1})
        Eventi.Add({"Open", 2})
        Eventi.Add({"Section", 4})
        Eventi.Add({"Section registry", 8})
        Eventi.Add({"Section agenda", 16})
        Eventi.Add({"Section map", 32})
        Eventi.Add({"Section gallery", 64})
        Eventi.Add({"Section dashboard", 128})
        Eventi.Add({"Section welcome", 256})

    End Sub

    ''' <summary>
    ''' Creates the columns of both table grids on first use and fills every control from
    ''' NT.Sistema. Column setup runs only while a grid has no columns (or, for the limits grid, no
    ''' data table), so later calls only reload data. Any exception is reported as E209 through
    ''' errore; False is also returned when DB.AggiungiColonnaGriglia gives Nothing, with errore
    ''' filled by that call.
    ''' </summary>
    Public Function CaricaSettaggi(ByRef errore As CPocketSell.CErrore) As Boolean

        errore.Reset()

        Try

            Dim GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
            Dim ListaGriglia As DataTable
            Dim GroupNameColumn As DevExpress.XtraGrid.Columns.GridColumn

            ' Video table schema: tablename, key, description and easy are plain columns, while
            ' system, device and event hold comma-separated names in the grid and bit sums in the
            ' JSON.
            If CTabella2.VistaGriglia.Columns.Count = 0 Then
                Dim datatabella As New DataTable
                Dim column As DataColumn

                ' Create sns column.
                column = New DataColumn
                column.ColumnName = "tablename"
                column.DataType = Type.GetType("System.String")
                datatabella.Columns.Add(column)

                ' Create sns column.
                column = New DataColumn
                column.ColumnName = "key"
                column.DataType = Type.GetType("System.String")
                datatabella.Columns.Add(column)

                ' Create sns column.
                column = New DataColumn
                column.ColumnName = "system"
                column.DataType = Type.GetType("System.String")
                datatabella.Columns.Add(column)

                ' Create sns column.
                column = New DataColumn
                column.ColumnName = "device"
                column.DataType = Type.GetType("System.String")
                datatabella.Columns.Add(column)

                ' Create sns column.
                column = New DataColumn
                column.ColumnName = "event"
                column.DataType = Type.GetType("System.String")
                datatabella.Columns.Add(column)

                ' Create sns column.
                column = New DataColumn
                column.ColumnName = "description"
                column.DataType = Type.GetType("System.String")
                datatabella.Columns.Add(column)

                ' Create sns column.
                column = New DataColumn
                column.ColumnName = "easy"
                column.DataType = Type.GetType("System.Int32")
                datatabella.Columns.Add(column)

                CTabella2.VisualizzaBottone(CTabella.TipoBottone.Giu) = False
                CTabella2.VisualizzaBottone(CTabella.TipoBottone.Su) = False

                CTabella2.SelezioneMultipla = False
                ' Each AggiungiColonnaGriglia call ends the load with False if it returns Nothing.
                GridColumn1 = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella2.VistaGriglia, CTabella2, New CDati.CCampo(CDati.TipoCampo.Testo, "tablename", NT.TR("TABLENAME"), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore)
                If IsNothing(GridColumn1) Then
                    Return False
                End If
                GridColumn1.OptionsColumn.FixedWidth = True

                GridColumn1 = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella2.VistaGriglia, CTabella2, New CDati.CCampo(CDati.TipoCampo.Testo, "key", NT.TR("KEY"), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore)
                If IsNothing(GridColumn1) Then
                    Return False
                End If
                GridColumn1.OptionsColumn.FixedWidth = True

                GridColumn1 = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella2.VistaGriglia, CTabella2, New CDati.CCampo(CDati.TipoCampo.Testo, "description", NT.TR("DESCRIPTION"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore)
                If IsNothing(GridColumn1) Then
                    Return False
                End If
                GridColumn1.OptionsColumn.FixedWidth = True

                GridColumn1 = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella2.VistaGriglia, CTabella2, New CDati.CCampo(CDati.TipoCampo.Check, "easy", "Easy", 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore)
                If IsNothing(GridColumn1) Then
                    Return False
                End If
                GridColumn1.OptionsColumn.FixedWidth = True


                '----------------------------------------------- sistema
                GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()

                GridColumn1.Caption = "Operating System"
                GridColumn1.FieldName = "system"
                GridColumn1.VisibleIndex = 2
                GridColumn1.OptionsColumn.FixedWidth = True
                GridColumn1.Width = 150

                Dim repo As New DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit

                For Each tipologia In Sistemi
                    repo.Items.Add(tipologia(0))
                Next
                GridColumn1.ColumnEdit = repo

                CTabella2.VistaGriglia.Columns.Add(GridColumn1)
                GroupNameColumn = GridColumn1

                '----------------------------------------------- device
                GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()

                GridColumn1.Caption = "Device"
                GridColumn1.FieldName = "device"
                GridColumn1.VisibleIndex = 3
                GridColumn1.OptionsColumn.FixedWidth = True
                GridColumn1.Width = 150

                repo = New DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit

                For Each tipologia In Dispositivi
                    repo.Items.Add(tipologia(0))
                Next
                GridColumn1.ColumnEdit = repo

                CTabella2.VistaGriglia.Columns.Add(GridColumn1)
                GroupNameColumn = GridColumn1

                '----------------------------------------------- event
                GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()

                GridColumn1.Caption = "Event"
                GridColumn1.FieldName = "event"
                GridColumn1.VisibleIndex = 3
                GridColumn1.OptionsColumn.FixedWidth = True
                GridColumn1.Width = 150

                repo = New DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit

                For Each tipologia In Eventi
                    repo.Items.Add(tipologia(0))
                Next
                GridColumn1.ColumnEdit = repo

                CTabella2.VistaGriglia.Columns.Add(GridColumn1)
                GroupNameColumn = GridColumn1

                CTabella2.TabellaDati = datatabella

            End If

            ' The limits grid is rebuilt when it has no columns or no data table. The columns are
            ' cleared first so a rebuild does not duplicate them, and DB.CreaColonneBase adds the
            ' shared base columns to the new table.
            If CTabella1.VistaGriglia.Columns.Count = 0 Or IsNothing(CTabella1.TabellaDati) Then

                CTabella1.VistaGriglia.Columns.Clear()

                Dim groupdatatabella As New DataTable
                Dim column1 As DataColumn

                ' Create sns column.
                column1 = New DataColumn
                column1.ColumnName = "nomegruppo"
                column1.DataType = Type.GetType("System.String")
                groupdatatabella.Columns.Add(column1)

                ' Create sns column.
                column1 = New DataColumn
                column1.ColumnName = "limite"
                column1.DataType = Type.GetType("System.Int32")
                groupdatatabella.Columns.Add(column1)

                DB.CreaColonneBase(groupdatatabella)

                CTabella1.VisualizzaBottone(CTabella.TipoBottone.Giu) = False
                CTabella1.VisualizzaBottone(CTabella.TipoBottone.Su) = False

                CTabella1.SelezioneMultipla = False
                GridColumn1 = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "nomegruppo", NT.TR("GROUPNAME"), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore)
                If IsNothing(GridColumn1) Then
                    Return False
                End If
                GridColumn1.OptionsColumn.FixedWidth = True

                GridColumn1 = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.NumeroIntero, "limite", NT.TR("LIMIT"), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore)
                If IsNothing(GridColumn1) Then
                    Return False
                End If
                GridColumn1.OptionsColumn.FixedWidth = True

                CTabella1.TabellaDati = groupdatatabella

            End If

            ' memorizza il video
            If Not IsNothing(NT.Sistema.Video) Then

                ' ind numbers the video rows from 1 in JSON order.
                Dim start As Integer = 1

                CTabella2.VistaGriglia.BeginDataUpdate()

                ' visualizza i video
                ListaGriglia = CTabella2.TabellaDati
                ' Clearing first makes repeated loads replace rows instead of appending;
                ' Begin/EndDataUpdate keep the grid from refreshing for each added row.
                ListaGriglia.Clear()

                Dim video As JObject

                For Each video In NT.Sistema.Video

                    Dim rigadati As DataRow
                    rigadati = ListaGriglia.NewRow

                    ' Each row gets a fresh gguid on every load; Salva writes none of these
                    ' bookkeeping columns back and rebuilds Video only from the content columns.
                    rigadati("gguid") = Guid.NewGuid.ToString
                    rigadati("ind") = start
                    rigadati("NN") = False
                    rigadati("CC") = 0
                    rigadati("arc") = 0
                    rigadati("eli") = 0
                    ' easy is optional in the JSON; when absent the cell stays DBNull, which Salva
                    ' turns back into 0.
                    If video.TryGetValue("easy", Nothing) Then
                        rigadati("easy") = CInt(video("easy"))
                    End If
                    rigadati("tablename") = CStr(video("tablename"))
                    rigadati("key") = CStr(video("key"))
                    ' Bit sums become names, for example system 5 gives "Windows,Apple".
                    rigadati("system") = CreaStringaValori(video("system"), Sistemi)
                    rigadati("device") = CreaStringaValori(video("device"), Dispositivi)
                    rigadati("event") = CreaStringaValori(video("event"), Eventi)
                    rigadati("description") = CStr(video("description"))

                    ListaGriglia.Rows.Add(rigadati)

                    start = start + 1
                Next

                CTabella2.VistaGriglia.EndDataUpdate()

            End If

            ' The auto-filter row is shown only when there is something to filter.
            If CTabella2.VistaGriglia.RowCount > 0 Then
                CTabella2.VistaGriglia.OptionsView.ShowAutoFilterRow = True
            Else
                CTabella2.VistaGriglia.OptionsView.ShowAutoFilterRow = False
            End If

            'limiti
            CTabella1.VistaGriglia.BeginDataUpdate()
            ListaGriglia = CTabella1.TabellaDati
            ListaGriglia.Clear()

            ' Each property of LimitiDati becomes one row, its name as the group name and its
            ' value as the limit.
            If Not IsNothing(NT.Sistema.LimitiDati) Then

                For Each limiti In NT.Sistema.LimitiDati.Properties

                    Dim rigadati As DataRow
                    rigadati = ListaGriglia.NewRow
                    rigadati("ind") = 0
                    rigadati("CC") = 0
                    rigadati("gguid") = Guid.NewGuid.ToString
                    rigadati("nomegruppo") = limiti.Name
                    rigadati("limite") = limiti.Value
                    ListaGriglia.Rows.Add(rigadati)

                Next

            End If

            CTabella1.VistaGriglia.EndDataUpdate()

            If CTabella1.VistaGriglia.RowCount > 0 Then
                CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = True
            Else
                CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = False
            End If

            ' Row values are set inside Begin/EndDataUpdate so the vertical grid redraws once.
            VGridControl2.BeginDataUpdate()

            ' TipoLogo 0 shows STANDARD; any other value shows IMAGE.
            If NT.Sistema.TipoLogo = 0 Then
                row4.Properties.Value = NT.TR("STANDARD")
            Else
                row4.Properties.Value = NT.TR("IMAGE")
            End If

            row1.Properties.Value = NT.Sistema.Seme
            row2.Properties.Value = NT.Sistema.LinkGuida
            row5.Properties.Value = NT.Sistema.LinkLogo
            VisualizzaBenvenuto.Properties.Value = NT.Sistema.VediBenvenuto
            BloccaVisualizzaBenvenuto.Properties.Value = NT.Sistema.BloccaVediBenvenuto
            TitoloBenvenuto.Properties.Value = NT.Sistema.TitoloBenvenuto
            DescrizioneBenvenuto.Properties.Value = NT.Sistema.DescrizioneBenvenuto
            TestoPulsanteBenvenuto.Properties.Value = NT.Sistema.TestoPulsanteBenvenuto
            TestoPulsanteBenvenuto2.Properties.Value = NT.Sistema.TestoPulsanteBenvenuto2

            ParametroPulsanteBenvenuto.Properties.Value = NT.Sistema.ParametroPulsanteBenvenuto
            ParametroPulsanteBenvenuto2.Properties.Value = NT.Sistema.ParametroPulsanteBenvenuto2
            ' The stored action numbers are used directly as list indexes, so a number outside
            ' DB.ElencoAzioniBenvenuto raises and the load ends with E209.
            AzionePulsanteBenvenuto.Properties.Value = DB.ElencoAzioniBenvenuto(NT.Sistema.AzionePulsanteBenvenuto)
            AzionePulsanteBenvenuto2.Properties.Value = DB.ElencoAzioniBenvenuto(NT.Sistema.AzionePulsanteBenvenuto2)
            ColoreSfondoBenvenuto.Properties.Value = NT.Sistema.ColoreSfondoBenvenuto
            ColoreTitoloBenvenuto.Properties.Value = NT.Sistema.ColoreTitoloBenvenuto
            ColoreDescrizioneBenvenuto.Properties.Value = NT.Sistema.ColoreDescrizioneBenvenuto
            ColorePulsanteBenvenuto.Properties.Value = NT.Sistema.ColorePulsanteBenvenuto
            ColorePulsanteBenvenuto2.Properties.Value = NT.Sistema.ColorePulsanteBenvenuto2
            ColoreTestoPulsanteBenvenuto.Properties.Value = NT.Sistema.ColoreTestoPulsanteBenvenuto
            ColoreTestoPulsanteBenvenuto2.Properties.Value = NT.Sistema.ColoreTestoPulsanteBenvenuto2


            row.Properties.Value = NT.Sistema.ColoreTestoFasciaDB
            row3.Properties.Value = NT.Sistema.ColoreSfondoFasciaDB

            ' indice walks QuadriBenvenuto in step with BoxBenvenuto. With more than five stored
            ' boxes QuadriBenvenuto(indice) is out of range and the load ends with E209; with
            ' fewer, the remaining box rows keep their earlier values.
            Dim indice As Integer = 0

            For Each box As JObject In NT.Sistema.BoxBenvenuto
                For Each riga As DevExpress.XtraVerticalGrid.Rows.EditorRow In QuadriBenvenuto(indice)
                    Select Case riga.Tag(1)
                        Case "1"
                            riga.Properties.Value = box("T").ToString
                        Case "2"
                            riga.Properties.Value = box("D").ToString
                        Case "3"
                            'recupera il file
                            If box("I").ToObject(Of Integer) = 0 AndAlso Not IsNothing(DB.RecuperaFile(NT.Sistema, "*welcome*", "welcome" & (indice + 1).ToString)) Then
                                riga.Properties.Value = "*" & NT.TR("IMAGE")
                            Else
                                riga.Properties.Value = DB.TipiIconeMenu(CStr(box("I").ToObject(Of Integer)))(0)
                            End If

                        Case "4"
                            riga.Properties.Value = DB.ElencoAzioniBenvenuto(box("A").ToObject(Of Integer))
                        Case "5"
                            riga.Properties.Value = box("P").ToString
                        Case "6"
                            riga.Properties.Value = box("LG").ToString
                        Case "7"
                            riga.Properties.Value = box("LV").ToString
                        Case "8"
                            riga.Properties.Value = box("LGM").ToString
                        Case "9"
                            riga.Properties.Value = box("LVM").ToString
                    End Select
                Next
                indice = indice + 1
            Next

            VGridControl2.EndDataUpdate()

        Catch ex As Exception
            errore.CodiceErrore = "E209"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Turns a bit sum into the comma-separated names of the list entries whose bit is set. Valore
    ''' is tested with a bitwise And against each entry's value, entries with an empty name are
    ''' skipped, and the trailing comma is cut off. Example with Sistemi and Valore 10: only 10 And
    ''' 2 and 10 And 8 are nonzero, giving "Android,Web"; Valore 0 gives an empty string.
    ''' </summary>
    Private Function CreaStringaValori(ByVal Valore As Double, ByVal Lista As List(Of Object())) As String
        Dim solovalori As String = ""

        For Each tipologia In Lista
            If Not tipologia(0) = "" Then
                If Valore And tipologia(1) Then
                    solovalori = solovalori & tipologia(0) & ","
                End If
            End If
        Next

        If Len(solovalori) > 0 Then
            solovalori = Mid(solovalori, 1, Len(solovalori) - 1)
        End If

        Return solovalori

    End Function

    ''' <summary>
    ''' Inverse of CreaStringaValori: splits the cell text on commas, trims each part and adds the
    ''' value of every list entry whose name matches. Example: "Windows, Apple" gives 1 + 4 = 5.
    ''' Unknown names add nothing, an empty string returns 0, and a name repeated in the text is
    ''' added once per occurrence.
    ''' </summary>
    Private Function EstraiBitWise(ByVal Categorie As String, ByVal Lista As List(Of Object())) As Double
        If Categorie = "" Then
            Return 0
        End If

        Dim valore As Double = 0
        Dim app() As String = Split(Categorie, ",")

        For mm = 0 To UBound(app)
            For Each tipologia In Lista
                If tipologia(0) = Trim(app(mm)) Then
                    valore = valore + tipologia(1)
                End If

            Next
        Next

        Return valore

    End Function

    ''' <summary>
    ''' Copies every control back into NT.Sistema and persists it. The order is: commit open
    ''' editors, rebuild LimitiDati, Video and BoxBenvenuto, and copy scalar fields. Then it calls
    ''' SalvaSettaggiSO and NT.SalvaSettaggiMCP, syncs, clears the change flags, and refreshes the
    ''' logo and welcome page. A failure in either save returns False with errore set and leaves the
    ''' change flags on; exceptions are reported as E210.
    ''' </summary>
    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean Implements IOpzioni.Salva

        errore.Reset()

        Try

            ' LimitiDati and BoxBenvenuto are emptied and rebuilt from the controls, and Video is
            ' replaced by a new JArray below, so only what the grids hold survives.
            NT.Sistema.LimitiDati.RemoveAll()
            NT.Sistema.BoxBenvenuto.RemoveAll()

            ' Closing and posting the active editors pushes a value still being typed into its
            ' table or row before it is read.
            CTabella1.VistaGriglia.CloseEditor()
            CTabella1.VistaGriglia.PostEditor()
            CTabella2.VistaGriglia.CloseEditor()
            CTabella2.VistaGriglia.PostEditor()
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()

            Dim TabellaDati As DataTable
            Dim JVT As JToken

            TabellaDati = CTabella1.TabellaDati
            For Each rigadati As DataRow In TabellaDati.Rows
                ' When two rows share a group name only the first is kept, because TryGetValue
                ' finds the entry already added.
                If NT.Sistema.LimitiDati.TryGetValue(rigadati("nomegruppo"), JVT) = False Then
                    NT.Sistema.LimitiDati.Add(rigadati("nomegruppo"), CInt(rigadati("limite")))
                End If
            Next

            TabellaDati = CTabella2.TabellaDati

            NT.Sistema.Video = New JArray
            Dim j As JObject

            For Each rigadati As DataRow In TabellaDati.Rows
                ' Fields of a deleted DataRow cannot be read, so rows removed in the grid but
                ' still present in the table are skipped.
                If Not rigadati.RowState = DataRowState.Deleted Then
                    j = New JObject
                    j.Add("tablename", CStr(rigadati("tablename")))
                    j.Add("key", CStr(rigadati("key")))
                    j.Add("easy", If(IsDBNull(rigadati("easy")), 0, CInt(rigadati("easy"))))
                    j.Add("description", rigadati("description").ToString)
                    ' The checked-combo text is turned back into a bit sum, e.g. "Telephone,
                    ' Tablet" stores device 6.
                    j.Add("system", EstraiBitWise(rigadati("system"), Sistemi))
                    j.Add("device", EstraiBitWise(rigadati("device"), Dispositivi))
                    j.Add("event", EstraiBitWise(rigadati("event"), Eventi))
                    NT.Sistema.Video.Add(j)
                End If
            Next

            ' Any value other than the translated STANDARD text counts as an image logo.
            If row4.Properties.Value = NT.TR("STANDARD") Then
                NT.Sistema.TipoLogo = 0
            Else
                NT.Sistema.TipoLogo = 1
            End If

            ' These row values go back into the same NT.Sistema members CaricaSettaggi read them
            ' from, so the two lists must stay in step.
            NT.Sistema.VediBenvenuto = VisualizzaBenvenuto.Properties.Value
            NT.Sistema.BloccaVediBenvenuto = BloccaVisualizzaBenvenuto.Properties.Value
            NT.Sistema.Seme = row1.Properties.Value
            NT.Sistema.LinkGuida = row2.Properties.Value
            NT.Sistema.LinkLogo = row5.Properties.Value
            NT.Sistema.TitoloBenvenuto = TitoloBenvenuto.Properties.Value
            NT.Sistema.DescrizioneBenvenuto = DescrizioneBenvenuto.Properties.Value
            NT.Sistema.TestoPulsanteBenvenuto = TestoPulsanteBenvenuto.Properties.Value
            NT.Sistema.TestoPulsanteBenvenuto2 = TestoPulsanteBenvenuto2.Properties.Value
            ' LinkPulsanteBenvenuto and IndiceImmagineBenvenuto are not editable here and are
            ' reset on every save.
            NT.Sistema.LinkPulsanteBenvenuto = ""
            NT.Sistema.AzionePulsanteBenvenuto = DB.ElencoAzioniBenvenutoTONumero(AzionePulsanteBenvenuto.Properties.Value)
            NT.Sistema.AzionePulsanteBenvenuto2 = DB.ElencoAzioniBenvenutoTONumero(AzionePulsanteBenvenuto2.Properties.Value)
            NT.Sistema.ParametroPulsanteBenvenuto = ParametroPulsanteBenvenuto.Properties.Value
            NT.Sistema.ParametroPulsanteBenvenuto2 = ParametroPulsanteBenvenuto2.Properties.Value

            NT.Sistema.ColoreSfondoBenvenuto = ColoreSfondoBenvenuto.Properties.Value
            NT.Sistema.ColoreTitoloBenvenuto = ColoreTitoloBenvenuto.Properties.Value
            NT.Sistema.ColoreDescrizioneBenvenuto = ColoreDescrizioneBenvenuto.Properties.Value
            NT.Sistema.ColorePulsanteBenvenuto = ColorePulsanteBenvenuto.Properties.Value
            NT.Sistema.ColorePulsanteBenvenuto2 = ColorePulsanteBenvenuto2.Properties.Value

            NT.Sistema.ColoreTestoPulsanteBenvenuto = ColoreTestoPulsanteBenvenuto.Properties.Value
            NT.Sistema.ColoreTestoPulsanteBenvenuto2 = ColoreTestoPulsanteBenvenuto2.Properties.Value
            NT.Sistema.IndiceImmagineBenvenuto = 0

            NT.Sistema.ColoreTestoFasciaDB = row.Properties.Value
            NT.Sistema.ColoreSfondoFasciaDB = row3.Properties.Value

            ' Each box becomes one JObject with keys chosen by the row Tag code. The boxes are
            ' appended in QuadriBenvenuto order, so the JSON order matches the box numbers used
            ' for welcome1..welcome5.
            For Each JS As List(Of Object) In QuadriBenvenuto
                Dim j1 As New JObject
                For Each riga As DevExpress.XtraVerticalGrid.Rows.EditorRow In JS
                    Select Case riga.Tag(1)
                        Case "1"
                            j1.Add("T", riga.Properties.Value.ToString)
                        Case "2"
                            j1.Add("D", riga.Properties.Value.ToString)
                        Case "3"
                            ' The "*IMAGE" marker set by BottoneImmagine or by loading is stored
                            ' as icon code 0; any other text is mapped back to its icon number.
                            If riga.Properties.Value.ToString = "*" & NT.TR("IMAGE") Then
                                j1.Add("I", 0)
                            Else
                                j1.Add("I", DB.TipiIconeTONumero(riga.Properties.Value.ToString))
                            End If
                        Case "4"
                            j1.Add("A", DB.ElencoAzioniBenvenutoTONumero(riga.Properties.Value.ToString))
                        Case "5"
                            j1.Add("P", riga.Properties.Value.ToString)
                        Case "6"
                            j1.Add("LG", riga.Properties.Value.ToString)
                        Case "7"
                            j1.Add("LV", riga.Properties.Value.ToString)
                        Case "8"
                            j1.Add("LGM", riga.Properties.Value.ToString)
                        Case "9"
                            j1.Add("LVM", riga.Properties.Value.ToString)
                    End Select
                Next
                NT.Sistema.BoxBenvenuto.Add(j1)
            Next

            ' The MCP save runs only after the SO save succeeded, and the change flags below are
            ' cleared only after both.
            If Not NT.Sistema.SalvaSettaggiSO(errore) Then
                Return False
            End If

            If NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, errore) = False Then
                Return False
            End If

            FM.SincronizzaSilenzioso()

            ' With both flags cleared, MODATT reports no pending changes.
            _MODATT = False
            CTabella1.MODATT = False

            ' With an image logo the main form's button shows the stored logo1 file, falling back
            ' to the built-in resource when no file is found.
            If NT.Sistema.TipoLogo = 1 Then

                Dim imagedata As Byte() = DB.RecuperaFile(NT.Sistema, "*logo*", "logo1")
                If Not IsNothing(imagedata) Then
                    Dim ms As New MemoryStream(imagedata)
                    FM.NavButton8.Glyph = Image.FromStream(ms)
                Else
                    FM.NavButton8.Glyph = My.Resources.logonios4
                End If

            Else
                FM.NavButton8.Glyph = My.Resources.logonios4
            End If

            ' If the welcome page is enabled it is rebuilt at once when it exists; otherwise the
            ' menu is generated. A GeneraMenu failure is shown to the user and Exit Try skips the
            ' rest, but the settings are already saved and the function still returns True.
            If NT.Sistema.VediBenvenuto Then

                If Not IsNothing(FM.PaginaBenvenuto) Then
                    FM.PaginaBenvenuto.Crea()
                Else
                    If Not FM.GeneraMenu(True, errore) Then
                        FM.VisualizzaErrore(errore.MessaggioErrore)
                        Exit Try
                    End If
                End If

            End If

        Catch ex As Exception
            errore.CodiceErrore = "E210"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Any value change in the vertical grid marks the panel as modified for MODATT.
    ''' </summary>
    Private Sub VGridControl2_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles VGridControl2.CellValueChanged

        _MODATT = True

    End Sub

    ''' <summary>
    ''' Double-clicking the settings label asks for a password. When it equals SuperPassword, the
    ''' second layout column, set to width 0 in the constructor, gets width 50 and the grid's top
    ''' margin grows to 45.
    ''' </summary>
    Private Sub Label2_DoubleClick(sender As Object, e As EventArgs) Handles Label2.DoubleClick

        Dim risp As String = NT.CINPUT("Insert password LANVEBEX", "")

        If risp <> "" Then
            If risp = SuperPassword Then

                VGridControl2.Margin = (New Padding(10, 45, 10, 7))

                TableLayoutPanel1.ColumnStyles(1).Width = 50
            End If
        End If

    End Sub

    ''' <summary>
    ''' Uploads the logo image. Buttons without a Tag are ignored, and the chosen file is stored
    ''' under folder "*logo*" with gguidrif logo1. On success row4 switches to IMAGE, so Salva sets
    ''' TipoLogo 1 and the main form shows this logo.
    ''' </summary>
    Private Sub RepositoryItemComboBox4_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles RepositoryItemComboBox4.ButtonClick

        If IsNothing(e.Button.Tag) Then Exit Sub

        Dim FileOperazione As New OpenFileDialog
        FileOperazione.Filter = NT.TR("IMAGEFILELOAD")
        FileOperazione.Title = NT.TR("SELECTIMAGEOFLOAD")
        FileOperazione.FileName = ""

        If FileOperazione.ShowDialog = System.Windows.Forms.DialogResult.OK And FileOperazione.FileName <> "" Then
            Dim bytesImmagine() As Byte = My.Computer.FileSystem.ReadAllBytes(FileOperazione.FileName)
            Dim img As Image = Image.FromStream(New System.IO.MemoryStream(bytesImmagine))
            'le immagini in fase di upload possono essere solo quelle nuove (e quelle esistenti già riapplicate)
            Dim percorso As CPocketSell.DatPercorsoFile = NT.SmontaPercorso(FileOperazione.FileName)
            If Not DB.InserisciFile(NT.Sistema, "*logo*", "logo1", "logo1" & "." & percorso.EstensioneFile, img, CDati.CTEMPFile.TipoFile.Immagine, NT.NTID, Errore) = True Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            Else
                row4.Properties.Value = NT.TR("IMAGE")
            End If
        End If

    End Sub


End Class
