Imports Newtonsoft.Json

Friend Class CFile
    Implements IControlloCampo
    Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing Implements IControlloCampo.PaginaTab
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        NT.TabCampo(Me)
        TextEdit1.Focus()
    End Sub
    Public Property ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing Implements IControlloCampo.ContenitoreScroll
    Public Event CampoLasciato(ByVal Campo As CDati.CCampoControllo) Implements IControlloCampo.CampoLasciato
    Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return TextEdit1.Visible
        End Get
        Set(value As Boolean)
            ' Only False is acted on; setting True changes nothing.
            If Not value Then
                'mostralabel viene ignorato. il campo non va mai visualizzato
                NT.StileControlloCampoNONVisualizzabile(TextEdit1, LabelControl1, Me)
            End If
        End Set
    End Property
    Private _ColoreBordo As Color = NT.ColoreBordoControllo
    Private Sub BordoControllo_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' Setting ColoreBordo does not repaint, so a new colour shows at the next Paint.
        ControlPaint.DrawBorder(e.Graphics, DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)
    End Sub
    Public Property HeightC() As Integer Implements Zenrerex.IControlloCampo.HeightC
        Set(ByVal value As Integer)
            Me.Height = value
        End Set
        Get
            Return Me.Height
        End Get
    End Property
    Public Property WidthC() As Integer Implements Zenrerex.IControlloCampo.WidthC
        Set(ByVal value As Integer)
            Me.Width = value
        End Set
        Get
            Return Me.Width
        End Get
    End Property

    Public Property TopC() As Integer Implements Zenrerex.IControlloCampo.TopC
        Set(ByVal value As Integer)
            Me.Top = value
        End Set
        Get
            Return Me.Top
        End Get
    End Property

    Public Property LeftC() As Integer Implements Zenrerex.IControlloCampo.LeftC
        Set(ByVal value As Integer)
            Me.Left = value
        End Set
        Get
            Return Me.Left
        End Get
    End Property

    Public Property AnchorC() As System.Windows.Forms.AnchorStyles Implements Zenrerex.IControlloCampo.AnchorC
        Set(ByVal value As AnchorStyles)
            Me.Anchor = value
        End Set
        Get
            Return Me.Anchor
        End Get
    End Property

    Public Property Margini() As System.Windows.Forms.Padding Implements Zenrerex.IControlloCampo.Margini
        Set(ByVal value As Padding)
            Margin = value
        End Set
        Get
            Return Me.Margin
        End Get
    End Property

    Public Property DockC() As System.Windows.Forms.DockStyle Implements Zenrerex.IControlloCampo.DockC
        Set(ByVal value As DockStyle)
            Me.Dock = value
        End Set
        Get
            Return Dock
        End Get
    End Property

    Public Property Cella As CCella = Nothing Implements Zenrerex.IControlloCampo.Cella
    Public Property AltezzaControllo As Integer = -1 Implements IControlloCampo.AltezzaControllo
    Public Property ColoreCampo As System.Drawing.Color Implements IControlloCampo.ColoreCampo
        Get
            Return TextEdit1.ForeColor
        End Get
        Set(value As System.Drawing.Color)
            TextEdit1.ForeColor = value
        End Set
    End Property
    Public Property ColoreEtichetta As System.Drawing.Color Implements IControlloCampo.ColoreEtichetta
        Get
            Return LabelControl1.ForeColor
        End Get
        Set(value As System.Drawing.Color)
            LabelControl1.ForeColor = value
        End Set
    End Property

    Public Property ColoreBordo As System.Drawing.Color Implements IControlloCampo.ColoreBordo
        Get
            Return _ColoreBordo
        End Get
        Set(value As System.Drawing.Color)
            _ColoreBordo = value
        End Set
    End Property
    Public Property FontEtichetta As Font Implements IControlloCampo.FontEtichetta
        Get
            Return LabelControl1.Font
        End Get
        Set(value As Font)
            LabelControl1.Font = value
        End Set
    End Property
    Public Property FontCampo As Font Implements IControlloCampo.FontCampo
        Get
            Return TextEdit1.Font
        End Get
        Set(value As Font)
            TextEdit1.Font = value
        End Set
    End Property
    Public Property Dettaglio As IDettaglio = Nothing Implements IControlloCampo.Dettaglio
    Public Property ColoreSfondoCampo As Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(value As Color)
            TextEdit1.BackColor = value
            ' The control background follows the editor, so the area around the editor matches it.
            Me.BackColor = value
        End Set
    End Property
    Public Property Chiave As String = "" Implements IControlloCampo.Chiave
    Public Property Bloccato As Boolean = False Implements IControlloCampo.Bloccato
    Public Event CambioValore(ByVal Campo As CDati.CCampoControllo) Implements IControlloCampo.CambioValore
    Public Property Obbligatorio As Boolean = False Implements IControlloCampo.Obbligatorio
    Public Property ValoreCampo(ByVal BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return _ValoreCampo
        End Get
        Set(value As Object)
            ' Bloccato holds BloccoMODATT only during the assignment and then goes back to what it
            ' was before.
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT
            _ValoreCampo = value
            _Bloccato = bBloccatoPrecedente
        End Set
    End Property
    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            Return TextEdit1.Enabled
        End Get
        Set(value As Boolean)
            If Not value Then
                ' Only load and remove are hidden. Save as and open stay visible, so a read-only
                ' field can still hand out its file.
                TextEdit1.Properties.Buttons(0).Visible = False
                TextEdit1.Properties.Buttons(1).Visible = False
                'disattivati non si sfumano (come un textbox)
                'colore sfondo campo se Ã© bianco cambio il colore li sfumo e lo setto nel campo se il colore Ã© giÃ  grigio allora vuol dire che il colore Ã© stato settato nei campi quindi non cambio nulla
                If Me.BackColor = NT.ColoreSfondoCampo Then
                    TextEdit1.BackColor = NT.ColoreDisattivatoCampo
                    Me.BackColor = NT.ColoreDisattivatoCampo
                End If
            End If
        End Set
    End Property
    Public Property Campo As CDati.CCampoControllo Implements Zenrerex.IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(value As CDati.CCampoControllo)
            _Campo = value
            NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)
        End Set
    End Property
    Public Property ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo) Implements Zenrerex.IControlloCampo.ElencoCampi
    Public Sub New()
        InitializeComponent()
        NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me)
    End Sub
    Private _Etichetta As String = ""
    Public Property Etichetta() As String Implements Zenrerex.IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(ByVal value As String)
            _Etichetta = value
            'qui dovrÃ² comunque lasciare il punto di domanda perchÃ© se cambio lingua invocherÃ  la get e da li devo aggiungerlo ( se obbligatorio)
            'quindi se devo modificare gia l'etichetta controllo prima se aggiungerlo
            If _Obbligatorio Then _Etichetta = _Etichetta & "*"
            LabelControl1.Text = _Etichetta
            If Trim(_Etichetta) = "" Then LabelControl1.Visible = False
        End Set
    End Property
    Public Property VisibleC As Boolean Implements Zenrerex.IControlloCampo.VisibleC
        Get
            Return Me.Visible
        End Get
        Set(ByVal value As Boolean)
            'qui non devo cambiar sfondo perchÃ© lo standard ha levato i visible in tabpage
            Me.Visible = value
        End Set
    End Property
    Private Sub CTesto_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        NT.RidimensionaCampo(TextEdit1, LabelControl1, Me)
    End Sub

    Private Sub TextEdit1_GotFocus(sender As Object, e As System.EventArgs) Handles TextEdit1.GotFocus
        NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)
    End Sub

    Private Sub LabelControl1_Click(sender As Object, e As System.EventArgs) Handles LabelControl1.Click
        If TextEdit1.Visible Then TextEdit1.Focus()
    End Sub

    Private Sub TextEdit1_Leave(sender As Object, e As System.EventArgs) Handles TextEdit1.Leave
        ' On leaving, the control background goes back to the editor's appearance colour, undoing
        ' any colour set while focused.
        Me.BackColor = TextEdit1.Properties.Appearance.BackColor
    End Sub
    Private Sub TextEdit1_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TextEdit1.ButtonClick
        Try
            ' The index is the position in the designer's Buttons list: 0 loads, 1 removes, 2
            ' saves a copy and 3 opens a copy. The fourth button is the predefined one, so
            ' reordering the buttons there changes what each click does.
            Select Case e.Button.Index
                Case 0
                    'carica file
                    Dim DialogoApriFile As New OpenFileDialog
                    DialogoApriFile.Filter = NT.TR("FILEOFLOAD")
                    DialogoApriFile.Title = NT.TR("SELECTFILEOFLOAD")
                    DialogoApriFile.FileName = ""
                    If DialogoApriFile.ShowDialog = Windows.Forms.DialogResult.OK And DialogoApriFile.FileName <> "" Then
                        ' The whole file is read before anything else changes, so a failed read
                        ' leaves the text and the value as they were.
                        Dim buffer() As Byte = My.Computer.FileSystem.ReadAllBytes(DialogoApriFile.FileName) 'leggi file
                        'crea guuid x il file
                        Dim NuovoGuuiName = Guid.NewGuid()
                        Dim NuovoGuuiNameString = NuovoGuuiName.ToString
                        'setto come descrizione del file quella presetnte nel percorso ma senza estensione (il file va entrambi cosí)
                        Dim GuidFileDaEliminare = ""
                        TextEdit1.Text = NT.SmontaPercorso(DialogoApriFile.FileName).NomeFileCompleto
                        If _ValoreCampo <> "" Then
                            ' Every backslash is doubled before parsing. The same Replace is
                            ' applied at each read of the stored value, so a change to the stored
                            ' format has to change all four reads together.
                            Dim DatiPrecedentiFile = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(_ValoreCampo, "\", "\\"))
                            ' The stored value must contain "gguidfile"; if it is missing, the
                            ' lookup throws and the outer handler shows the message with the field
                            ' unchanged.
                            GuidFileDaEliminare = DatiPrecedentiFile("gguidfile").ToString
                            'se c'é un file l'oggetto é creato non é vuoto altrimenti basta creare un nuovo oggetto per quel campo
                            'sto passando un guid vecchio se vale 0 allora non ce nulla qui da togliere ma basta crearmi un oggetto di inserimento nuovo
                            'se hanno messo c:\uhy\dsss.txt importato
                            If Dettaglio.ElencoTEMPFile.ContainsKey(GuidFileDaEliminare) Then
                                ' Drops a pending, not yet saved insert for the file being
                                ' replaced. The replaced guid still travels to the new entry as
                                ' GGUIDRifOLD.
                                Dettaglio.ElencoTEMPFile.Remove(GuidFileDaEliminare)
                            End If
                        End If
                        Dim dati As New Dictionary(Of String, String)
                        dati.Add("gguidfile", NuovoGuuiNameString)
                        dati.Add("nomefile", TextEdit1.Text)
                        dati.Add("tid", NT.NTID)
                        ' The stored value is JSON with gguidfile, nomefile and tid. For example,
                        ' loading C:\docs\report.pdf gives a new guid, nomefile "report.pdf" and
                        ' the current NT.NTID.
                        ValoreCampo(False) = JsonConvert.SerializeObject(dati)
                        ' This must follow the line above, since it copies _ValoreCampo.
                        ' ElencoCampi must hold both NomeCampo and "file_" plus NomeCampo, or the
                        ' lookup throws.
                        ElencoCampi.Item(_Campo.NomeCampo).ValoreCampo(False) = _ValoreCampo
                        ElencoCampi.Item("file_" & _Campo.NomeCampo).ValoreCampo(False) = TextEdit1.Text
                        'NON SALVO IL FILE NEL DB QUI AGGIUNGO LE SUE INFO ALL ARRAY DI CTempFile
                        'inserisco in gguidfile il guuiddel file temp facendo IN modo cosí che NT, ad ogni modifica del dettaglio, mi va ad aggiornare anche i temp file
                        Dim NuovoGuudTempFile As New CDati.CTEMPFile
                        NuovoGuudTempFile.NomeFileIniziale = DialogoApriFile.FileName
                        NuovoGuudTempFile.Tipo = Zenrerex.CDati.CTEMPFile.TipoFile.File
                        NuovoGuudTempFile.GGUIDCampo = _Campo.GGUID
                        NuovoGuudTempFile.Operazione = Zenrerex.CDati.CTEMPFile.TipoOperazione.Inserimento
                        ' The entry is keyed by this new guid, so adding it to ElencoTEMPFile
                        ' cannot collide with the removed old entry. The file bytes stay in memory
                        ' until the record is saved.
                        NuovoGuudTempFile.GGUIDRif = NuovoGuuiNameString 'gguid nuovo nel campo 
                        NuovoGuudTempFile.GGUIDRifOLD = GuidFileDaEliminare 'vecchio stringa
                        NuovoGuudTempFile.NomeCampo = _Campo.NomeCampo
                        NuovoGuudTempFile.NomeTabella = _Campo.NomeTabella
                        NuovoGuudTempFile.File = buffer
                        NuovoGuudTempFile.NomeFile = TextEdit1.Text
                        'inserisco in gggu il nome del campo
                        Dettaglio.ElencoTEMPFile.Add(NuovoGuuiNameString, NuovoGuudTempFile)
                        'evento che mi fa capire che Ã© cambiato un valore per l'html
                        RaiseEvent CambioValore(_Campo)
                    End If
                Case 1
                    'rimuovi file
                    If _ValoreCampo = "" Then
                        FM.VisualizzaErrore(NT.TR("NOFILETODELETE"))
                        Exit Sub
                    End If
                    Dim GuidFileDaEliminare = ""
                    If _ValoreCampo <> "" Then
                        Dim DatiPrecedentiFile = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(_ValoreCampo, "\", "\\"))
                        GuidFileDaEliminare = DatiPrecedentiFile("gguidfile").ToString
                        'GESTIONE REMOVE SOLO SE NON E STATO INSERITO NELL ARRAY STATICO GIÃ OR ORA E PRESENTE (ex'io ho inserito ora il file lo eliminom,modifica poi rimbiacciamo il file con altro lo elimino poi la mofica.... se faccio questo io prima l'array c'é r quel caso lo elimino qui non lo reinserirei)
                        If Dettaglio.ElencoTEMPFile.ContainsKey(GuidFileDaEliminare) Then Dettaglio.ElencoTEMPFile.Remove(GuidFileDaEliminare)
                        If Not Dettaglio.ElencoTEMPFile.ContainsKey(GuidFileDaEliminare) Then
                            Dim NuovoGuudTempFile As New CDati.CTEMPFile
                            NuovoGuudTempFile.NomeFileIniziale = ""
                            NuovoGuudTempFile.Tipo = Zenrerex.CDati.CTEMPFile.TipoFile.File
                            NuovoGuudTempFile.GGUIDCampo = _Campo.GGUID
                            NuovoGuudTempFile.Operazione = Zenrerex.CDati.CTEMPFile.TipoOperazione.Eliminazione
                            NuovoGuudTempFile.GGUIDRif = GuidFileDaEliminare
                            NuovoGuudTempFile.GGUIDRifOLD = ""
                            NuovoGuudTempFile.NomeCampo = _Campo.NomeCampo
                            NuovoGuudTempFile.NomeTabella = _Campo.NomeTabella
                            Dettaglio.ElencoTEMPFile.Add(GuidFileDaEliminare, NuovoGuudTempFile)
                        End If
                    End If
                    TextEdit1.Text = ""
                    ValoreCampo(False) = ""
                    'evento che mi fa capire che Ã© cambiato un valore per l'html
                    RaiseEvent CambioValore(_Campo)
                Case 2, 3
                    'salva con nome file
                    'salva         
                    'vado a recuperare tramite loginuser ed action eventualemnte anche il nome tabella  
                    'leggo il file dal DB
                    'preparo finestra salvataggio file
                    'scrivo file
                    'lo apro
                    If _ValoreCampo = "" Then
                        FM.VisualizzaErrore(NT.TR("NOFILEUPLOAD"))
                        Exit Sub
                    End If
                    Dim Dati = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(_ValoreCampo, "\", "\\"))
                    ' Nothing here is treated as the file not being stored locally. In the cloud
                    ' case the user is offered a download; otherwise an error is shown.
                    Dim FileBuffer() As Byte = DB.RecuperaFile(NT.Sistema, _Campo.NomeTabella, Dati("gguidfile").ToString)
                    'se file buffer non c'é nel DB controllo se sono in cloud.. se sono in cloud avvso e se vuole scaricarli
                    If IsNothing(FileBuffer) Then
                        'non è stato scaricato parte lo scarica e lo aggiunge al database
                        If NT.Sistema.Cloud Then
                            FM.ResettaPopMenu()
                            FM.AggiungiTestoPopMenu(NT.TR("FILECLOUD?"), My.Resources.Resources.diskette32, True)
                            If e.Button.Index = 2 Then
                                ' The tag is read by PremoBottonePOP. Tag(0) picks the action, and
                                ' for "SCARICASI" Tag(1) is 0 for save as then open, or 1 for open
                                ' from the temp folder.
                                AddHandler FM.AggiungiVocePopMenu(NT.TR("YES"), New Object() {"SCARICASI", 0}, My.Resources.Resources.checkmark32, True).ItemClick, AddressOf PremoBottonePOP
                            Else
                                AddHandler FM.AggiungiVocePopMenu(NT.TR("YES"), New Object() {"SCARICASI", 1}, My.Resources.Resources.checkmark32, True).ItemClick, AddressOf PremoBottonePOP
                            End If
                            AddHandler FM.AggiungiVocePopMenu(NT.TR("NO"), New Object() {"SCARICANO"}, My.Resources.Resources.close32, True).ItemClick, AddressOf PremoBottonePOP
                            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                            ' The download and the save or open continue in PremoBottonePOP when
                            ' an item is clicked, not after this line.
                            FM.PM.ShowPopup(MousePosition)
                        Else
                            'in locale visualizza errore.. ovvio se ha caricato il file é in locale
                            FM.VisualizzaErrore(NT.TR("NOFILEINDB"))
                        End If
                    Else
                        ' Only the extension and name of the stored nomefile are used. With
                        ' EstensioneFile "pdf", the filter becomes the translated "FILE" text,
                        ' then " (*.pdf)|*.pdf".
                        Dim Percorso = NT.SmontaPercorso(Dati("nomefile").ToString)
                        Dim PercorsoDove As String = ""
                        If e.Button.Index = 2 Then
                            Dim DialogoSalvaFile As New SaveFileDialog
                            DialogoSalvaFile.Filter = NT.TR("FILE") & " (*." & Percorso.EstensioneFile & ")|*." & Percorso.EstensioneFile
                            DialogoSalvaFile.Title = NT.TR("NAMEFILESAVE") '"Specify filename for save"
                            DialogoSalvaFile.CheckPathExists = True
                            DialogoSalvaFile.FileName = Percorso.NomeFileCompleto
                            Dim RisDialogo = DialogoSalvaFile.ShowDialog
                            ' Leaves without writing when the dialog is cancelled or returns an
                            ' empty name.
                            If DialogoSalvaFile.FileName = "" Or RisDialogo <> vbOK Then Exit Sub
                            PercorsoDove = DialogoSalvaFile.FileName
                        Else
                            ' Answering No leaves before anything is written to the temp folder.
                            If NT.CBOX(NT.TR("VISCOPYFILE"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Exit Sub
                            'file temp  
                            PercorsoDove = PercorsoFileTemp()
                            Try
                                If Not IO.File.Exists(PercorsoDove) Then IO.File.Delete(PercorsoDove)
                            Catch ex As Exception
                            End Try
                        End If
                        If PercorsoDove = "" Then Exit Sub
                        Try
                            IO.File.WriteAllBytes(PercorsoDove, FileBuffer)
                        Catch ex As Exception
                            'ho ricevuto una secondary thread exception con questo codice
                            FM.VisualizzaErrore(ex.Message)
                            Exit Sub
                        End Try
                        ' Process.Start with a file path opens it in the application Windows
                        ' associates with its extension.
                        Process.Start(PercorsoDove) 'MMainRichiamaFileEsterno(PercorsoDove) non richiamiamo direttamente con il load del file ma prima verifichiamo l'esistenza
                    End If
            End Select
        Catch ex As Exception
            'sul file derivante da click
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Handles the download prompt built for buttons 2 and 3 when the file is in the cloud.
    ''' </summary>
    Public Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
        If e.Item.Tag(0) = "SCARICASI" Then
            Dim OpenDirect As Integer = e.Item.Tag(1)
            ' Every exit before the dialogs resets the cursor, at the two error exits and before
            ' the save or open step. A new early exit must reset it too.
            FM.Cursor = Cursors.WaitCursor
            'devo scaricarli
            Dim Dati = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(_ValoreCampo, "\", "\\"))
            Dim ServizioSincro As New CSincro
            Dim FileDaDb = ServizioSincro.ScaricaFile(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, _Campo.NomeTabella, Dati("gguidfile").ToString, False, Errore)
            ' A failure is reported only when nothing came back and the error code differs from
            ' "E000".
            If IsNothing(FileDaDb) And Errore.CodiceErrore <> "E000" Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                FM.Cursor = Cursors.Default
                Exit Sub
            Else
                'inserisco il file nellla tabella files altrimenti al remove file non lo troverei
                If Not DB.InserisciFile(NT.Sistema, _Campo.NomeTabella, Dati("gguidfile").ToString, Dati("nomefile").ToString, FileDaDb, CDati.CTEMPFile.TipoFile.File, NT.NTID, Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    FM.Cursor = Cursors.Default
                    Exit Sub
                Else
                    'tutto ok il file é stato inserito
                    'inserisco file in ctempfile inserimento visto che il file non é in cloud e se é brutto non me ne sono ancora accorto 
                    Dim NuovoGuudTempFile As New CDati.CTEMPFile
                    NuovoGuudTempFile.NomeFileIniziale = Dati("nomefile").ToString
                    NuovoGuudTempFile.Tipo = Zenrerex.CDati.CTEMPFile.TipoFile.File
                    NuovoGuudTempFile.GGUIDCampo = _Campo.GGUID
                    NuovoGuudTempFile.Operazione = Zenrerex.CDati.CTEMPFile.TipoOperazione.Inserimento
                    ' The entry is keyed by the existing guid, and GGUIDRifOLD is empty because no
                    ' earlier file is replaced. Add throws if that guid already has a pending
                    ' entry.
                    NuovoGuudTempFile.GGUIDRif = Dati("gguidfile").ToString 'gguid nuovo nel campo 
                    NuovoGuudTempFile.GGUIDRifOLD = "" 'vecchio stringa
                    NuovoGuudTempFile.NomeCampo = _Campo.NomeCampo
                    NuovoGuudTempFile.NomeTabella = _Campo.NomeTabella
                    NuovoGuudTempFile.File = FileDaDb
                    NuovoGuudTempFile.NomeFile = TextEdit1.Text
                    'inserisco in gggu il nome del campo
                    Dettaglio.ElencoTEMPFile.Add(Dati("gguidfile").ToString, NuovoGuudTempFile)
                End If
                FM.Cursor = Cursors.Default
                ' OpenDirect is Tag(1) from the menu item. 0 asks where to save and then opens the
                ' file, 1 writes it to the temp folder and opens it there.
                If OpenDirect = 0 Then
                    Dim Percorso = NT.SmontaPercorso(Dati("nomefile").ToString)
                    Dim DialogoSalvaFile As New SaveFileDialog
                    DialogoSalvaFile.Filter = NT.TR("FILE") & " (*." & Percorso.EstensioneFile & ")|*." & Percorso.EstensioneFile
                    DialogoSalvaFile.Title = NT.TR("NAMEFILESAVE") '"Specify filename for save"
                    DialogoSalvaFile.CheckPathExists = True
                    DialogoSalvaFile.FileName = Percorso.NomeFileCompleto
                    Dim RisDialogo = DialogoSalvaFile.ShowDialog
                    If DialogoSalvaFile.FileName = "" Or RisDialogo <> vbOK Then Exit Sub
                    IO.File.WriteAllBytes(DialogoSalvaFile.FileName, FileDaDb)
                    Process.Start(DialogoSalvaFile.FileName) 'MMainRichiamaFileEsterno(PercorsoDove) non richiamiamo direttamente con il load del file ma prima verifichiamo l'esistenza
                    Exit Sub
                Else
                    Dim PercorsoDove = PercorsoFileTemp()
                    Try
                        If Not IO.File.Exists(PercorsoDove) Then IO.File.Delete(PercorsoDove)
                    Catch ex As Exception
                    End Try
                    If PercorsoDove = "" Then Exit Sub
                    Try
                        IO.File.WriteAllBytes(PercorsoDove, FileDaDb)
                    Catch ex As Exception
                        FM.VisualizzaErrore(ex.Message)
                        Exit Sub
                    End Try
                    Process.Start(PercorsoDove) 'MMainRichiamaFileEsterno(PercorsoDove) non richiamiamo direttamente con il load del file ma prima verifichiamo l'esistenza
                    Exit Sub
                End If
            End If
        ElseIf e.Item.Tag(0) = "SCARICANO" Then
            'mi pare non serve
        End If
        Catch ex As Exception
            ' The copy is written before it is opened; a file that can't be opened (no program for it) only shows the message.
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Only the file name is kept. For example, "C:\docs\report.pdf" becomes NT.PercorsoTemp
    ''' followed by "report.pdf", so two files with the same name share one temp path and the later
    ''' write replaces the earlier.
    ''' </summary>
    Private Function PercorsoFileTemp() As String
        'solo il nome del file, senza cartelle, dentro la cartella temporanea
        Return NT.PercorsoTemp & IO.Path.GetFileName(TextEdit1.Text)
    End Function
    ''' <summary>
    ''' Holds "" or the JSON text built on load. With late binding, Nothing compares equal to "", so
    ''' a field never set counts as empty.
    ''' </summary>
    Private _ValoreCampo As Object
    Private _Campo As New CDati.CCampoControllo
End Class
