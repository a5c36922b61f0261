''' <summary>
''' Hosts a set of saved grid views for one menu entry, each shown as a CEditorVista inside its own
''' tab of XtraTabControl1. Assigning VoceMenu runs Inizializza, which builds the tabs from the
''' module's "VIEWS" JSON parameter and gathers the union of their tables in ElencoTabelle, so
''' Aggiorna can reload only the views that read a changed table. The page has a browse mode and an
''' edit mode, and the current mode is held only in SimpleButton2's translated caption ("EDIT1" or
''' "SAVE"). The actions menu built in SimpleButton1_Click depends on that caption, and
''' PremoBottonePOP carries out the chosen item against the selected tab. Saving in edit mode
''' rebuilds "VIEWS" from the Viste list and writes the serialized parameters back to the so_forms
''' row.
''' </summary>
Friend Class CVista
    Implements IPagina

    ''' <summary>
    ''' Union without duplicates of the tables read by every loaded view, filled in Inizializza and
    ''' rebuilt from scratch on save; other code can test a table name against it before calling
    ''' Aggiorna.
    ''' </summary>
    Public ElencoTabelle As List(Of String) = New List(Of String)
    Public Sub Aggiorna(ByVal NomeTabella As String)
        ' Only views whose own table list contains the name are reloaded, so a change to an
        ' unrelated table costs no queries.
        For Each NV As CEditorVista In Viste
            If NV.ElencoTabelle.Contains(NomeTabella) Then
                NV.CaricaDati()
            End If
        Next
    End Sub
    ''' <summary>
    ''' The interface members from here down to Editabile and VisualizzaTabella return fixed values
    ''' and discard anything assigned to them, because this page works through its CEditorVista tabs
    ''' rather than a single table.
    ''' </summary>
    Friend ReadOnly Property Tabella As CTabella Implements IPagina.Tabella
        Get

            Return Nothing
        End Get
    End Property
    Friend Property Cestino As Integer Implements IPagina.Cestino
        Get
            Return 0
        End Get
        Set(value As Integer)

        End Set
    End Property
    Friend Property NumeroArchivio As Integer Implements IPagina.NumeroArchivio
        Get
            Return 0
        End Get
        Set(value As Integer)

        End Set
    End Property

    Public Sub Inizializza()
        Label1.Text = _VoceMenu.Etichetta
        ' Puts the sub-label 5 pixels inside the right edge of the main label, so the two captions
        ' read as one line.
        Label2.Left = Label1.Left + Label1.Width - 5

        ' The sub-label is blanked when it matches the main label case-insensitively, for example
        ' "Clienti" and "CLIENTI", so the same text is not shown twice.
        If LCase(_VoceMenu.Etichetta) <> LCase(_VoceMenu.SottoEtichetta) Then
            Label2.Text = _VoceMenu.SottoEtichetta
        Else
            Label2.Text = ""
        End If
        If _VoceMenu.Modulo.Parametri.ContainsKey("VIEWS") Then
            Dim PaginaActive As DevExpress.XtraTab.XtraTabPage = Nothing
            For Each Vista As Newtonsoft.Json.Linq.JObject In _VoceMenu.Modulo.Parametri("VIEWS")
                Dim DaAggiungere As Boolean = True
                For Each PaginaEsistente As CEditorVista In Viste
                    ' A view whose gguid already has a tab is skipped, so running this again does
                    ' not create duplicate tabs.
                    If PaginaEsistente.GGUID = Vista("gguid") Then
                        DaAggiungere = False
                        Exit For
                    End If
                Next
                If DaAggiungere Then
                    Dim CPagina As New CEditorVista
                    CPagina.Vista = Me
                    CPagina.ContenitoreVista = Me
                    CPagina.VistaEditazione = False
                    CPagina.GGUID = Vista("gguid")
                    CPagina.Campi = Vista("fields")
                    CPagina.Tabelle = Vista("tables")
                    CPagina.VistaDefault = Vista("default")
                    CPagina.PaginaTab = XtraTabControl1.TabPages.Add()
                    ' The first view added becomes the selected tab, but any view marked default
                    ' replaces it, and the last default wins: with A (not default), B (default)
                    ' and C (default), C ends up selected.
                    If IsNothing(PaginaActive) Then
                        PaginaActive = CPagina.PaginaTab
                    End If
                    If CPagina.VistaDefault Then
                        PaginaActive = CPagina.PaginaTab
                    End If
                    CPagina.PaginaTab.Text = Vista("title").ToString
                    ' Each tab holds its CEditorVista as its first control; PremoBottonePOP,
                    ' SimpleButton1_Click and SimpleButton3_Click rely on this when they read
                    ' Controls(0).
                    CPagina.PaginaTab.Controls.Add(CPagina)
                    CPagina.Margin = New Padding(0)
                    CPagina.Dock = DockStyle.Fill
                    Viste.Add(CPagina)
                    ' The main grid is built before the data is loaded, and ElencoTabelle is read
                    ' only after that, once the view has worked out which tables it uses.
                    CPagina.CreaTabellaPrincipale()
                    CPagina.CaricaDati()
                    For Each S As String In CPagina.ElencoTabelle
                        If Not ElencoTabelle.Contains(S) Then
                            ElencoTabelle.Add(S)
                        End If
                    Next
                End If

            Next
            If Not IsNothing(PaginaActive) Then
                XtraTabControl1.SelectedTabPage = PaginaActive
            End If

        End If
        ' With no stored views, one empty view is created in edit mode and the page switches to
        ' editing, so the user starts by designing the first view. Its edit flag is set directly
        ' because PassaAEditazione runs before it is added to Viste.
        If Viste.Count = 0 Then
            Dim CPagina As New CEditorVista
            CPagina.Vista = Me
            CPagina.ContenitoreVista = Me
            CPagina.VistaEditazione = True
            CPagina.PaginaTab = XtraTabControl1.TabPages.Add()
            CPagina.PaginaTab.Text = Label1.Text
            CPagina.PaginaTab.Controls.Add(CPagina)
            CPagina.Margin = New Padding(0)
            CPagina.Dock = DockStyle.Fill
            PassaAEditazione()
            Viste.Add(CPagina)

            CPagina.CreaTabellaPrincipale()
            CPagina.CaricaDati()
        End If

    End Sub
    Private Viste As New List(Of CEditorVista)
    ''' <summary>
    ''' TipoModulo and PaginaTAB are plain stored values for the IPagina interface.
    ''' </summary>
    Friend Property TipoModulo As CDati.TipoModulo = CDati.TipoModulo.Nessuno Implements IPagina.TipoModulo
    Private _PaginaTAB As DevExpress.XtraTab.XtraTabPage = Nothing
    Friend Property PaginaTAB As DevExpress.XtraTab.XtraTabPage Implements IPagina.PaginaTAB
        Get
            Return _PaginaTAB
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTAB = value
        End Set
    End Property


    Public Sub New()

        ' Chiamata richiesta da Progettazione componenti.
        InitializeComponent()
        SimpleButton3.Text = NT.TR("TABLE")
        SimpleButton2.Text = NT.TR("EDIT1")
        SimpleButton1.Text = NT.TR("ACTIONS")
        SimpleButton4.Text = NT.TR("VIEW")


        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata InitializeComponent().
        TableLayoutPanel10.ColumnStyles(2).Width = 0.0
    End Sub

    Private _VoceMenu As FMain.CVoceMenu = Nothing

    Friend Property VoceMenu As FMain.CVoceMenu Implements IPagina.VoceMenu

        Get
            Return _VoceMenu
        End Get
        Set(ByVal value As FMain.CVoceMenu)
            ' Only the first non-null assignment stores the menu entry and triggers Inizializza;
            ' any later assignment leaves the stored entry and the built tabs unchanged, and
            ' Nothing is ignored.
            If Not IsNothing(value) Then
                If IsNothing(_VoceMenu) Then
                    _VoceMenu = value
                    Me.Inizializza()
                Else
                    _VoceMenu.Equals(value)
                End If
            End If
        End Set
    End Property

    Friend Property Editabile As Boolean Implements IPagina.Editabile
        Get
            Return False
        End Get
        Set(value As Boolean)

        End Set
    End Property
    Friend Property VisualizzaTabella As Boolean Implements IPagina.VisualizzaTabella

        Get
            Return False
        End Get
        Set(value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Runs the popup item chosen from the menu built in SimpleButton1_Click, always against the
    ''' view in the selected tab; with no selected tab nothing happens.
    ''' </summary>
    Friend Sub PremoBottonePOP(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Implements IPagina.PremoBottonePOP
        Dim Vista As CEditorVista = Nothing
        Dim PaginaActive As DevExpress.XtraTab.XtraTabPage = XtraTabControl1.SelectedTabPage
        If Not IsNothing(PaginaActive) Then
            Vista = CType(PaginaActive.Controls(0), CEditorVista)
            ' The action key is compared against the keys that SimpleButton1_Click passes when it
            ' creates each menu item.
            Dim Azione = e.Item.Tag(0)
            If Azione = "DUPLICAVISTA" Then
                Dim CPagina As New CEditorVista
                CPagina.Vista = Me
                CPagina.ContenitoreVista = Me
                CPagina.VistaEditazione = False
                ' The copy gets a new gguid and deep clones of the fields and tables, so later
                ' edits to the copy do not change the original view's JSON. It is never the
                ' default and opens in edit mode.
                CPagina.GGUID = System.Guid.NewGuid.ToString
                CPagina.Campi = Vista.Campi.DeepClone()
                CPagina.Tabelle = Vista.Tabelle.DeepClone()
                CPagina.VistaDefault = False
                CPagina.PaginaTab = XtraTabControl1.TabPages.Add()
                CPagina.PaginaTab.Text = PaginaActive.Text & " - " & NT.TR("COPY")
                CPagina.PaginaTab.Controls.Add(CPagina)
                CPagina.Margin = New Padding(0)
                CPagina.Dock = DockStyle.Fill
                CPagina.VistaEditazione = True
                Viste.Add(CPagina)
                CPagina.CreaTabellaPrincipale()
                CPagina.CaricaDati()
                XtraTabControl1.SelectedTabPage = CPagina.PaginaTab

                Exit Sub

            End If
            If Azione = "ELIMINAVISTA" Then
                ' The last remaining tab cannot be deleted, so the page always keeps at least one
                ' view.
                If XtraTabControl1.TabPages.Count = 1 Then
                    FM.VisualizzaErrore(NT.TR("UNDELVIEW"))
                    Exit Sub
                End If
                ' Any answer other than No deletes. Deletion only changes Viste and the tabs; the
                ' stored parameters change only at the next save, which rebuilds "VIEWS" from
                ' Viste.
                If NT.CBOX(NT.TR("DELVIEW"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") <> FMessaggio.TipoMessaggio.No Then
                    Viste.Remove(Vista)
                    XtraTabControl1.TabPages.Remove(PaginaActive)
                End If
                Exit Sub
            End If
            If Azione = "NUOVAVISTA" Then
                Dim CPagina As New CEditorVista
                CPagina.Vista = Me
                CPagina.ContenitoreVista = Me
                CPagina.VistaEditazione = True
                CPagina.PaginaTab = XtraTabControl1.TabPages.Add()
                CPagina.PaginaTab.Text = Label1.Text
                CPagina.PaginaTab.Controls.Add(CPagina)
                CPagina.Margin = New Padding(0)
                CPagina.Dock = DockStyle.Fill
                CPagina.VistaEditazione = True
                Viste.Add(CPagina)
                CPagina.CreaTabellaPrincipale()
                CPagina.CaricaDati()

                XtraTabControl1.SelectedTabPage = CPagina.PaginaTab


                Exit Sub
            End If
            If Azione = "RINOMINAVISTA" Then
                ' An empty reply keeps the current title; the new title is persisted as the view's
                ' "title" only when the page is saved.
                Dim Parola As String = NT.CINPUT(NT.TR("NAMEVIEW"), PaginaActive.Text, False)
                If Parola <> "" Then
                    PaginaActive.Text = Parola
                End If
                Exit Sub
            End If
            If Azione = "AGGIORNAGRIGLIA" Then
                Vista.CaricaDati()
                Exit Sub
            End If
            If Azione = "SCELTACOLONNE" Then
                Vista.CTabella3.VistaGriglia.ColumnsCustomization()
                Exit Sub
            End If
            If Azione = "FISSA" Then
                ' FISSA and AUTOMATICA switch the grid between fixed column widths and widths
                ' fitted to the view; the menu offers whichever is not active.
                Vista.CTabella3.VistaGriglia.OptionsView.ColumnAutoWidth = False
                Exit Sub
            End If
            If Azione = "AUTOMATICA" Then
                Vista.CTabella3.VistaGriglia.OptionsView.ColumnAutoWidth = True
                Exit Sub
            End If
            If Azione = "ESPORTA" Then
                ' The export file is named from the page label and the tab title, for example
                ' "Clienti (Attivi)"; on failure the message held in Errore is shown.
                If Not NT.EsportaGriglia(Vista.CTabella3.Griglia, Errore, Label1.Text & " (" & Vista.PaginaTab.Text & ")") Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                Else
                    FM.VisualizzaConferma(NT.TR("EXPORTDATACOMPLETE"))
                End If
                Exit Sub
            End If
            If Azione = "STAMPAGRIGLIA" Then
                Vista.CTabella3.VistaGriglia.OptionsPrint.UsePrintStyles = True

                ' Prints the current grid in landscape with 38-unit margins on every side, using
                ' print styles and opening a preview with the grid's look and feel.
                Dim Link1 As DevExpress.XtraPrinting.PrintableComponentLink = New DevExpress.XtraPrinting.PrintableComponentLink(New DevExpress.XtraPrinting.PrintingSystem())
                Link1.Margins = New System.Drawing.Printing.Margins(38, 38, 38, 38)
                Link1.Landscape = True
                Link1.Component = Vista.CTabella3.Griglia
                Link1.Margins.Right = 38
                Link1.Margins.Left = 38
                Link1.Margins.Top = 38
                Link1.Margins.Bottom = 38
                Link1.CreateDocument(True)
                Link1.ShowPreview(Vista.CTabella3.Griglia.LookAndFeel)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Interface member that returns True without using its SQL or error arguments; each
    ''' CEditorVista loads its own data.
    ''' </summary>
    Friend Function CaricaDati(ByVal StringaSQL As String, ByRef errore As CPocketSell.CErrore) As Boolean Implements IPagina.CaricaDati

        Return True
    End Function
    ''' <summary>
    ''' Edit mode is marked by changing SimpleButton2's caption to the translated "SAVE"; the click
    ''' handlers compare against that caption, so the translation must stay the same while the page
    ''' is open.
    ''' </summary>
    Private Sub PassaAEditazione()
        SimpleButton2.Text = NT.TR("SAVE")
        SimpleButton4.Visible = False
        SimpleButton3.Visible = True
        TableLayoutPanel10.ColumnStyles(2).Width = 100.0
        For Each vista As CEditorVista In Viste
            vista.VistaEditazione = True
        Next
    End Sub
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        ' Save rebuilds the whole "VIEWS" array from Viste in list order and rebuilds
        ' ElencoTabelle, so tables used only by deleted views drop out.
        If SimpleButton2.Text = NT.TR("SAVE") Then
            'SIamo in salvataggio dell'intero modulo
            ElencoTabelle.Clear()
            Dim NewParametri As New Newtonsoft.Json.Linq.JArray

            For Each Vista As CEditorVista In Viste
                Dim NewVista As New Newtonsoft.Json.Linq.JObject()
                Dim Tabelle As Newtonsoft.Json.Linq.JArray = Vista.Tabelle
                NewVista.Add("gguid", Vista.GGUID)
                NewVista.Add("title", Vista.PaginaTab.Text)
                NewVista.Add("default", Vista.VistaDefault)
                NewVista.Add("tables", Tabelle)
                NewVista.Add("fields", Vista.Campi)
                NewParametri.Add(NewVista)
                ' Each view's grid is rebuilt and reloaded during the save so it reflects the
                ' definition just written.
                Vista.CreaTabellaPrincipale()
                Vista.CaricaDati()
                For Each s As String In Vista.ElencoTabelle
                    If Not ElencoTabelle.Contains(s) Then ElencoTabelle.Add(s)
                Next
            Next
            ' The old key is removed first so Add inserts the fresh array instead of meeting an
            ' existing entry.
            If _VoceMenu.Modulo.Parametri.ContainsKey("VIEWS") Then
                _VoceMenu.Modulo.Parametri.Remove("VIEWS")
            End If
            _VoceMenu.Modulo.Parametri.Add("VIEWS", NewParametri)
            ' The complete parameter set, not only "VIEWS", is serialized and written to the
            ' so_forms row with this module's gguid, together with the current tid.
            If Not NT.Sistema.EseguiSQL("UPDATE so_forms SET tid=" & NT.NTID.ToString & ",param='" & NT.CONVAP(Newtonsoft.Json.JsonConvert.SerializeObject(_VoceMenu.Modulo.Parametri)) & "' WHERE gguid='" & NT.CONVAP(_VoceMenu.Modulo.GGUIDModulo) & "'", Errore, "7", False) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            Else
                FM.VisualizzaConferma(NT.TR("SAVECOMPLETE"))
            End If
            ' Base tables are reloaded after the update whether it succeeded or not.
            DB.CaricaTabelleBase(NT.Sistema, Errore)
        Else
            ' Any caption other than "SAVE" or "EDIT1" makes the click do nothing.
            If SimpleButton2.Text = NT.TR("EDIT1") Then
                PassaAEditazione()

            End If
        End If


    End Sub

    ''' <summary>
    ''' Leaves edit mode without saving: only the selected view is rebuilt and reloaded, every view
    ''' loses its edit flag, and the caption, hidden column and button 4 return to browse state.
    ''' </summary>
    Private Sub SimpleButton3_Click(sender As Object, e As EventArgs) Handles SimpleButton3.Click
        Dim PaginaActive As DevExpress.XtraTab.XtraTabPage = XtraTabControl1.SelectedTabPage
        If Not IsNothing(PaginaActive) Then
            Dim Vista As CEditorVista = PaginaActive.Controls(0)
            Vista.CreaTabellaPrincipale()
            Vista.CaricaDati()
        End If
        For Each vista As CEditorVista In Viste
            vista.VistaEditazione = False
        Next
        SimpleButton2.Text = NT.TR("EDIT1")
        TableLayoutPanel10.ColumnStyles(2).Width = 0.0
        SimpleButton4.Visible = False

    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        ' The shared popup menu is cleared first so items from a previous opening do not build up.
        FM.ResettaPopMenu()
        Dim Vista As CEditorVista = Nothing
        Dim PaginaActive As DevExpress.XtraTab.XtraTabPage = XtraTabControl1.SelectedTabPage
        If Not IsNothing(PaginaActive) Then
            Vista = CType(PaginaActive.Controls(0), CEditorVista)

            Dim sottovoci As New List(Of DevExpress.XtraBars.BarItem)
            Dim NewBott As DevExpress.XtraBars.BarItem
            ' In edit mode the menu offers rename, new, duplicate and delete for views. Otherwise
            ' it offers refresh, a Table submenu, export and print.
            If SimpleButton2.Text = NT.TR("SAVE") Then
                NewBott = FM.AggiungiVocePopMenu(NT.TR("RENAME"), {"RINOMINAVISTA"}, My.Resources.Resources.edit32, True)
                AddHandler NewBott.ItemClick, AddressOf PremoBottonePOP
                NewBott = FM.AggiungiVocePopMenu(NT.TR("NEWVIEW"), {"NUOVAVISTA"}, My.Resources.Resources.document_add32, True)
                AddHandler NewBott.ItemClick, AddressOf PremoBottonePOP
                NewBott = FM.AggiungiVocePopMenu(NT.TR("DUPVIEW"), {"DUPLICAVISTA"}, My.Resources.Resources.copy232, True)
                AddHandler NewBott.ItemClick, AddressOf PremoBottonePOP
                NewBott = FM.AggiungiVocePopMenu(NT.TR("ERASEVIEW"), {"ELIMINAVISTA"}, My.Resources.Resources.document_close32, True)
                AddHandler NewBott.ItemClick, AddressOf PremoBottonePOP

            Else
                NewBott = FM.AggiungiVocePopMenu(NT.TR("UPDATE"), {"AGGIORNAGRIGLIA"}, My.Resources.Resources.refresh32, True)
                AddHandler NewBott.ItemClick, AddressOf PremoBottonePOP
                NewBott = FM.AggiungiVocePopMenu(NT.TR("SELECTCOLUMNS"), {"SCELTACOLONNE"}, My.Resources.Resources.table_header32, False)
                AddHandler NewBott.ItemClick, AddressOf PremoBottonePOP
                sottovoci.Add(NewBott)
                ' Only the width mode that is not active is offered: with ColumnAutoWidth True the
                ' menu shows the fixed option, otherwise the automatic one.
                If Not Vista.CTabella3.VistaGriglia.OptionsView.ColumnAutoWidth Then
                    NewBott = FM.AggiungiVocePopMenu(NT.TR("WIDTHCOLUMNAUTO"), {"AUTOMATICA"}, My.Resources.Resources.split_cells32, False)
                    AddHandler NewBott.ItemClick, AddressOf PremoBottonePOP
                    sottovoci.Add(NewBott)
                Else
                    NewBott = FM.AggiungiVocePopMenu(NT.TR("WIDTHCOLUMNFIX"), {"FISSA"}, My.Resources.Resources.row32, False)
                    AddHandler NewBott.ItemClick, AddressOf PremoBottonePOP
                    sottovoci.Add(NewBott)
                End If
                FM.AggiungiMenuPopMenu(NT.TR("TABLE"), My.Resources.Resources.table32, sottovoci, True)

                NewBott = FM.AggiungiVocePopMenu(NT.TR("EXPORT"), {"ESPORTA"}, My.Resources.Resources.export32, True)
                AddHandler NewBott.ItemClick, AddressOf PremoBottonePOP
                NewBott = FM.AggiungiVocePopMenu(NT.TR("PRINTER"), {"STAMPAGRIGLIA"}, My.Resources.Resources.printer32, True)
                AddHandler NewBott.ItemClick, AddressOf PremoBottonePOP
            End If
            ' The popup opens only if some item was added, placed 5 pixels below the button's
            ' bottom edge in screen coordinates.
            If FM.BottoniMenuPop.Count > 0 Then
                FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                Dim posiz As Point = SimpleButton1.PointToScreen(New Point(0, SimpleButton1.Height + 5))
                FM.PM.ShowPopup(posiz)
            End If
        End If




    End Sub
End Class
