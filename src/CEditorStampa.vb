' A print-template designer control that stacks five resizable rich-text blocks (report start,
' page start, details, page end, report end) in a container and shows the print settings in a
' DevExpress vertical property grid. The interface properties read and write grid rows directly,
' so the grid is the store for title, page format, size, margins, orientation, continuous form and
' visibility. Page-format edits reach AggiornaFormatoPagina through the editor handlers and
' RowChanged, and that method copies the grid values onto the page setup of each block. Each block
' owns a RidimensionaBlocco helper that lets the user drag the block's bottom edge, then calls
' back into FineRidimensiona to restack the blocks. TrovaCampi and EliminaCampi parse the JSON
' kept in the Name of each text field and image to find or remove fields tied to a table.
Imports System.Windows.Forms

Partial Friend Class CEditorStampa
    Inherits System.Windows.Forms.UserControl
    Implements IEditorStampa

#Region " DICHIARAZIONI "
    ''' <summary>
    ''' The values follow the order in which the constructor creates the blocks, so right after
    ''' construction a block's index in Blocchi is its TipoBlocco value minus one.
    ''' </summary>
    Enum TipoBlocco
        InizioReport = 1
        InizioPagina = 2
        Dettagli = 3
        FinePagina = 4
        FineReport = 5
    End Enum

#End Region

#Region " PROPRIETA' "

    ''' <summary>
    ''' Flag che indica se la stampa è su modulo continuo
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ModuloContinuo As Boolean Implements IEditorStampa.ModuloContinuo
        Get
            ' CloseEditor and PostEditor commit a value still being typed in the grid into its
            ' row, so the getter does not return the value from before the user's last edit; the
            ' other grid-backed getters do the same. A Nothing row value converts to False here.
            Me.VGridControl2.CloseEditor()
            Me.VGridControl2.PostEditor()
            Return Me.row13.Properties.Value
        End Get
        Set(value As Boolean)
            ' BeginDataUpdate and EndDataUpdate bracket the write so the grid refreshes once after
            ' the value is set; the other grid-backed setters follow the same pattern.
            Me.VGridControl2.BeginDataUpdate()
            Me.row13.Properties.Value = value
            Me.VGridControl2.EndDataUpdate()
        End Set
    End Property


    ''' <summary>
    ''' Riferimento al testo attualmente selezionato nel template della stampa
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TestoSelezionato As TXTextControl.TextControl = Nothing Implements IEditorStampa.TestoSelezionato

    ''' <summary>
    ''' Elenco delle stampe attualmente visualizzate nel viewer dello schedario. Serve per 
    ''' poter chiamare le procedure di inserimento campo o immagine all'interno del template
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ElencoStampe As CElencoStampe = Nothing Implements IEditorStampa.ElencoStampe


    ''' <summary>
    ''' Indica i vari utenti a cui è visibile la stampa
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Visualizzabile As Double Implements IEditorStampa.Visualizzabile
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            ' The grid row holds the checked category names as a string;
            ' GeneraBitWiseCategorieUtenti turns that string into the Double this property
            ' exposes, and the setter goes the other way with GeneraStringaCategorieUtenti.
            Return MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, row9.Properties.Value)
        End Get
        Set(value As Double)
            Me.VGridControl2.BeginDataUpdate()
            Me.row9.Properties.Value = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, value)
            Me.VGridControl2.EndDataUpdate()
        End Set
    End Property


    ''' <summary>
    ''' Restituisce l'eventuale selettore campo associato al componente
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SelettoreCampo As CSelettoreCampo Implements IEditorStampa.SelettoreCampo
        Get
            ' The ClickRiga handler is attached to CSelettoreCampo1 through Handles, so assigning
            ' a different selector through this setter moves that handler to the new instance.
            Return CSelettoreCampo1
        End Get
        Set(value As CSelettoreCampo)
            CSelettoreCampo1 = value
        End Set
    End Property

    ''' <summary>
    ''' Proprietà per impostare il DockC del controllo
    ''' </summary>
    ''' <value>DockStyle.Fill, oppure None</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DockC As DockStyle Implements IEditorStampa.DockC
        Get
            Return Me.Dock
        End Get
        Set(value As DockStyle)
            Me.Dock = value
        End Set
    End Property


    ''' <summary>
    ''' Riferimento alla TabPage padre della TabControl che contiene il componente
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PaginaTAB As DevExpress.XtraTab.XtraTabPage = Nothing Implements IEditorStampa.PaginaTAB


    ''' <summary>
    ''' Nome della tabella padre all'interno del template
    ''' </summary>
    ''' <value></value>
    ''' <returns>Nome della tabella, oppure stringa vuota se non è associata a una tabella/funzione</returns>
    ''' <remarks></remarks>
    Public Property NomeTabellaPadre As String = "" Implements IEditorStampa.NomeTabellaPadre

    ''' <summary>
    ''' The public field and the StringheSQL property expose the same list; assigning the property
    ''' replaces the instance, so code still holding the old list no longer sees later changes.
    ''' </summary>
    Public _StringheSQL As New List(Of Dictionary(Of String, Object))
    ''' <summary>
    ''' Queries SQL da eseguire per eseguire gli eventuali campi del template di stampa
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StringheSQL As List(Of Dictionary(Of String, Object)) Implements IEditorStampa.StringheSQL
        Get
            Return _StringheSQL
        End Get
        Set(value As List(Of Dictionary(Of String, Object)))
            _StringheSQL = value
        End Set
    End Property


    ''' <summary>
    ''' Il nome della stampa
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NomeStampa As String Implements IEditorStampa.NomeStampa
        Get
            ' row8 holds the title; the constructor fills it from TitoloStampa, but the two are
            ' not linked afterwards, so setting TitoloStampa later does not change this value.
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return row8.Properties.Value
        End Get
        Set(value As String)
            Me.VGridControl2.BeginDataUpdate()
            Me.row8.Properties.Value = value
            Me.VGridControl2.EndDataUpdate()
        End Set
    End Property

    Private _GGUID As String = ""
    ''' <summary>
    ''' The getter returns the backing field, not row14, so only this setter keeps the two in step;
    ''' a value typed into row14 in the grid is not read back here.
    ''' </summary>
    Public Property GGUID As String Implements IEditorStampa.GGUID
        Get
            Return _GGUID
        End Get
        Set(value As String)
            _GGUID = value
            Me.VGridControl2.BeginDataUpdate()
            Me.row14.Properties.Value = _GGUID
            Me.VGridControl2.EndDataUpdate()
        End Set
    End Property


    ''' <summary>
    ''' Il nome del formato pagina associato alla stampa
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NomeFormatoPagina As String Implements IEditorStampa.NomeFormatoPagina
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            ' row holds the format name chosen in the paper combo; the constructor and the combo
            ' handler set it together with width, height and KindPagina.
            Return row.Properties.Value
        End Get
        Set(value As String)
            Me.VGridControl2.BeginDataUpdate()
            Me.row.Properties.Value = value
            Me.VGridControl2.EndDataUpdate()
        End Set
    End Property

    ''' <summary>
    ''' Kept outside the grid; it takes the KIND entry of FormatiPagina when a format is picked, or
    ''' MMain.KindStandardStampa when the standard format is found at construction.
    ''' </summary>
    Private _KindPagina As String = "A4"
    ''' <summary>
    ''' Il formato pagina associato alla stampa
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property KindPagina As String Implements IEditorStampa.KindPagina
        Get
            Return _KindPagina
        End Get
        Set(value As String)
            _KindPagina = value
        End Set
    End Property

    ''' <summary>
    ''' Associa all'oggetto l'altezza del formato foglio in esame
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AltezzaPagina As Long Implements IEditorStampa.AltezzaPagina
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            ' The value is in millimetres: the constructor and the combo handler store rounded
            ' WMM/HMM values, and AggiornaFormatoPagina hands it to blocks whose PageUnit is
            ' Millimeter.
            Return row6.Properties.Value
        End Get
        Set(value As Long)
            Me.VGridControl2.BeginDataUpdate()
            Me.row6.Properties.Value = value
            Me.VGridControl2.EndDataUpdate()
        End Set
    End Property

    ''' <summary>
    ''' Associa all'oggetto la larghezza del formato foglio in esame
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LarghezzaPagina As Long Implements IEditorStampa.LarghezzaPagina
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return row5.Properties.Value
        End Get
        Set(value As Long)
            VGridControl2.BeginDataUpdate()
            row5.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property

    ''' <summary>
    ''' Associa all'oggetto il margine superiore per il formato foglio in esame
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MargineSuperiore As Long Implements IEditorStampa.MargineSuperiore
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return row1.Properties.Value
        End Get
        Set(value As Long)
            VGridControl2.BeginDataUpdate()
            row1.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property

    ''' <summary>
    ''' Associa all'oggetto il margine inferiore per il formato foglio in esame
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MargineInferiore As Long Implements IEditorStampa.MargineInferiore
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return row2.Properties.Value
        End Get
        Set(value As Long)
            VGridControl2.BeginDataUpdate()
            row2.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property

    ''' <summary>
    ''' Associa all'oggetto il margine destro per il formato foglio in esame
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MargineDestro As Long Implements IEditorStampa.MargineDestro
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            ' row3 is the right margin and row4 the left, matching their captions;
            ' AggiornaFormatoPagina keeps this mapping when it sets PageMargins.
            Return row3.Properties.Value
        End Get
        Set(value As Long)
            Me.VGridControl2.BeginDataUpdate()
            Me.row3.Properties.Value = value
            Me.VGridControl2.EndDataUpdate()
        End Set
    End Property

    ''' <summary>
    ''' Associa all'oggetto il margine sinistro per il formato foglio in esame
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MargineSinistro As Long Implements IEditorStampa.MargineSinistro
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return row4.Properties.Value
        End Get
        Set(value As Long)
            VGridControl2.BeginDataUpdate()
            row4.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property

    ''' <summary>
    ''' Associa all'oggetto l'orientamento per il formato foglio in esame
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InOrizzontale As Boolean Implements IEditorStampa.InOrizzontale
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return row7.Properties.Value
        End Get
        Set(value As Boolean)
            VGridControl2.BeginDataUpdate()
            row7.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property

#End Region

#Region " CAMPI "
    ''' <summary>
    ''' Field initialisers run before the constructor body, so this translated text is what the
    ''' constructor writes into the title row.
    ''' </summary>
    Dim _TitoloStampa As String = MMain.NT.TR("PRINTER")
    Public BloccoSelezionato As CBloccoEditor = Nothing

    ''' <summary>
    ''' Blocks in top-to-bottom order; the same list instance is handed to each RidimensionaBlocco,
    ''' so replacing or reordering it changes how drags restack the blocks.
    ''' </summary>
    Public Blocchi As New List(Of CBloccoEditor)
    ''' <summary>
    ''' Keyed by paper name; each value holds NOME, KIND, H and W as reported by PaperSize
    ''' (hundredths of an inch), plus HMM and WMM converted to millimetres.
    ''' </summary>
    Private FormatiPagina As New Dictionary(Of String, Dictionary(Of String, Object))
    ''' <summary>
    ''' While True, AggiornaFormatoPagina returns at once without touching the grid or the blocks.
    ''' </summary>
    Private BloccaAggiorna As Boolean = False
#End Region

#Region " METODI "

    Public Property TitoloStampa As String Implements IEditorStampa.TitoloStampa
        Get
            Return _TitoloStampa
        End Get
        Set(value As String)
            _TitoloStampa = value
        End Set
    End Property


    Sub New()
        InitializeComponent()
        ' Hides the tab strip, so the tab pages cannot be switched by clicking headers.
        Me.XtraTabControl1.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False
        Blocchi.Clear()
        ' Each of the five blocks is built the same way: a visible CBloccoEditor with its own
        ' RidimensionaBlocco, added to Contenitore at full container width and 200 pixels high,
        ' anchored to stretch horizontally, and placed directly under the previous block.
        Dim objBloccoTMP As New CBloccoEditor
        objBloccoTMP.Visibile = True
        objBloccoTMP.Ridimensiona = New RidimensionaBlocco(objBloccoTMP)
        objBloccoTMP.TipoBlocco = TipoBlocco.InizioReport
        objBloccoTMP.NomeBlocco = MMain.NT.TR("STARTPRINTREPORT")
        Me.Contenitore.Controls.Add(objBloccoTMP)
        objBloccoTMP.Top = 0
        objBloccoTMP.Left = 0
        objBloccoTMP.Width = Me.Contenitore.Width
        objBloccoTMP.Height = 200
        objBloccoTMP.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Blocchi.Add(objBloccoTMP)

        objBloccoTMP = New CBloccoEditor
        objBloccoTMP.Visibile = True
        objBloccoTMP.Ridimensiona = New RidimensionaBlocco(objBloccoTMP)
        objBloccoTMP.TipoBlocco = TipoBlocco.InizioPagina
        objBloccoTMP.NomeBlocco = MMain.NT.TR("STARTPRINTPAGE")
        Me.Contenitore.Controls.Add(objBloccoTMP)
        ' Top is the previous block's bottom; with five blocks of 200 the tops come out as 0, 200,
        ' 400, 600 and 800.
        objBloccoTMP.Top = Blocchi(Blocchi.Count - 1).Top + Blocchi(Blocchi.Count - 1).Height
        objBloccoTMP.Left = 0
        objBloccoTMP.Width = Me.Contenitore.Width
        objBloccoTMP.Height = 200
        objBloccoTMP.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Blocchi.Add(objBloccoTMP)

        objBloccoTMP = New CBloccoEditor
        objBloccoTMP.Visibile = True
        objBloccoTMP.Ridimensiona = New RidimensionaBlocco(objBloccoTMP)
        objBloccoTMP.TipoBlocco = TipoBlocco.Dettagli
        objBloccoTMP.NomeBlocco = MMain.NT.TR("DETAILPRINT")
        Me.Contenitore.Controls.Add(objBloccoTMP)
        objBloccoTMP.Top = Blocchi(Blocchi.Count - 1).Top + Blocchi(Blocchi.Count - 1).Height
        objBloccoTMP.Left = 0
        objBloccoTMP.Width = Me.Contenitore.Width
        objBloccoTMP.Height = 200
        objBloccoTMP.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Blocchi.Add(objBloccoTMP)

        objBloccoTMP = New CBloccoEditor
        objBloccoTMP.Visibile = True
        objBloccoTMP.Ridimensiona = New RidimensionaBlocco(objBloccoTMP)
        objBloccoTMP.TipoBlocco = TipoBlocco.FinePagina
        objBloccoTMP.NomeBlocco = MMain.NT.TR("ENDPRINTPAGE")
        Me.Contenitore.Controls.Add(objBloccoTMP)
        objBloccoTMP.Top = Blocchi(Blocchi.Count - 1).Top + Blocchi(Blocchi.Count - 1).Height
        objBloccoTMP.Left = 0
        objBloccoTMP.Width = Me.Contenitore.Width
        objBloccoTMP.Height = 200
        objBloccoTMP.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Blocchi.Add(objBloccoTMP)

        objBloccoTMP = New CBloccoEditor
        objBloccoTMP.Visibile = True
        objBloccoTMP.Ridimensiona = New RidimensionaBlocco(objBloccoTMP)
        objBloccoTMP.TipoBlocco = TipoBlocco.FineReport
        objBloccoTMP.NomeBlocco = MMain.NT.TR("ENDPRINTREPORT")
        Me.Contenitore.Controls.Add(objBloccoTMP)
        objBloccoTMP.Top = Blocchi(Blocchi.Count - 1).Top + Blocchi(Blocchi.Count - 1).Height
        objBloccoTMP.Left = 0
        objBloccoTMP.Width = Me.Contenitore.Width
        objBloccoTMP.Height = 200
        objBloccoTMP.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Blocchi.Add(objBloccoTMP)

        ' Lays the blocks out once before the resize helpers are wired; the loop below is what
        ' connects each helper to Blocchi and to FineRidimensiona.
        Me.FineRidimensiona()
        Me.Blocchi(0).Testo.Focus()

        For Each objBlocco As CBloccoEditor In Blocchi
            ' Each helper shares the same Blocchi list, so a drag on one block can shift the
            ' blocks below it.
            objBlocco.Ridimensiona.Blocchi = Blocchi
            AddHandler objBlocco.Ridimensiona.FineRidimensionamento, AddressOf FineRidimensiona
            objBlocco.ContenitorePadre = Me
            ' From here on the blocks measure pages in millimetres: 210 x 297 with 10 mm margins,
            ' matching the 10 mm the margin rows get further down.
            objBlocco.Testo.PageUnit = TXTextControl.MeasuringUnit.Millimeter
            objBlocco.Testo.PageSize.Height = 297
            objBlocco.Testo.PageSize.Width = 210
            objBlocco.Testo.PageMargins.Top = 10
            objBlocco.Testo.PageMargins.Bottom = 10
            objBlocco.Testo.PageMargins.Left = 10
            objBlocco.Testo.PageMargins.Right = 10
        Next

        'Inizializzo la lista dei formati pagina
        Me.RepositoryItemComboBox1.Items.Clear()
        Me.FormatiPagina.Clear()
        ' With a valid installed printer its paper sizes are listed; otherwise a single fallback
        ' size named after the standard format is used, 827 x 1169 hundredths of an inch.
        Dim prtdoc As New System.Drawing.Printing.PrintDocument
        For Each objK As System.Drawing.Printing.PaperSize In If(prtdoc.PrinterSettings.IsValid, prtdoc.PrinterSettings.PaperSizes, New Drawing.Printing.PrinterSettings.PaperSizeCollection({New Drawing.Printing.PaperSize(FormatoStandardStampa, 827, 1169)}))
            ' Paper names can repeat in a printer's list; only the first size with a given name is
            ' kept, in both the dictionary and the combo.
            If Me.FormatiPagina.ContainsKey(objK.PaperName) = False Then
                Dim objFP As New Dictionary(Of String, Object)
                objFP.Add("NOME", objK.PaperName)
                objFP.Add("KIND", objK.Kind)
                objFP.Add("H", objK.Height)
                objFP.Add("W", objK.Width)
                ' PaperSize units are hundredths of an inch and one hundredth is 0.254 mm; for the
                ' fallback size 827 x 0.254 = 210.058 and 1169 x 0.254 = 296.926, which round to
                ' 210 and 297 further down.
                objFP.Add("HMM", objK.Height * 0.254)
                objFP.Add("WMM", objK.Width * 0.254)
                Me.FormatiPagina.Add(objK.PaperName, objFP)
                Me.RepositoryItemComboBox1.Items.Add(objK.PaperName)
            End If
        Next
        'Imposto lo standard
        If Me.FormatiPagina.ContainsKey(MMain.FormatoStandardStampa) = True Then
            Me.row.Properties.Value = MMain.FormatoStandardStampa
            ' The NomeFormatoPagina setter writes row again inside a data update, so the previous
            ' line's value is just restated.
            Me.NomeFormatoPagina = MMain.FormatoStandardStampa
            Me.KindPagina = MMain.KindStandardStampa
            Me.row5.Properties.Value = Math.Round(Me.FormatiPagina(MMain.FormatoStandardStampa)("WMM"), 0)
            Me.row6.Properties.Value = Math.Round(Me.FormatiPagina(MMain.FormatoStandardStampa)("HMM"), 0)
        Else
            'NO standard, piglio il primo
            Dim keyz As New List(Of String)(Me.FormatiPagina.Keys)
            ' When no sizes were collected, the format, size and kind stay at their earlier
            ' values, with KindPagina still "A4".
            If keyz.Count > 0 Then
                ' Falls back to the first key the dictionary enumerates.
                Me.row.Properties.Value = Me.FormatiPagina(keyz(0))("NOME")
                Me.NomeFormatoPagina = Me.FormatiPagina(keyz(0))("NOME")
                Me.KindPagina = Me.FormatiPagina(keyz(0))("KIND")
                Me.row5.Properties.Value = Math.Round(Me.FormatiPagina(keyz(0))("WMM"), 0)
                Me.row6.Properties.Value = Math.Round(Me.FormatiPagina(keyz(0))("HMM"), 0)
            End If
        End If

        ' Margins row1 to row4 (top, bottom, right, left) start at 10 mm, matching the page
        ' margins already set on the blocks.
        Me.row1.Properties.Value = 10
        Me.row2.Properties.Value = 10
        Me.row3.Properties.Value = 10
        Me.row4.Properties.Value = 10
        Me.row13.Properties.Value = False
        Me.row8.Properties.Value = Me.TitoloStampa

        Me.category1.Properties.Caption = MMain.NT.TR("PRINTER")
        Me.TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo
        Me.TableLayoutPanel2.BackColor = MMain.NT.ColoreSfondo
        Me.category.Properties.Caption = MMain.NT.TR("PAGE")
        Me.row.Properties.Caption = MMain.NT.TR("FORMAT")
        Me.row5.Properties.Caption = MMain.NT.TR("WIDTH")
        Me.row6.Properties.Caption = MMain.NT.TR("HEIGHT")
        Me.row7.Properties.Caption = MMain.NT.TR("LANDSCAPE")
        Me.row1.Properties.Caption = MMain.NT.TR("MARGINTOP")
        Me.row2.Properties.Caption = MMain.NT.TR("MARGINBOTTOM")
        Me.row3.Properties.Caption = MMain.NT.TR("MARGINRIGHT")
        Me.row4.Properties.Caption = MMain.NT.TR("MARGINLEFT")

        Me.category1.Properties.Caption = MMain.NT.TR("PRINTER")
        Me.row8.Properties.Caption = MMain.NT.TR("TITLE")
        Me.row9.Properties.Caption = MMain.NT.TR("DISPLAYABLE")
        Me.row13.Properties.Caption = MMain.NT.TR("CONTFORM")

        Me.category2.Properties.Caption = MMain.NT.TR("DETAILPRINT")
        Me.row10.Properties.Caption = MMain.NT.TR("COLORDETREP")
        Me.row11.Properties.Caption = MMain.NT.TR("COLORDET1")
        Me.row12.Properties.Caption = MMain.NT.TR("COLORDET2")
        Me.row10.Properties.Value = Color.White
        Me.row11.Properties.Value = Color.White
        Me.row12.Properties.Value = Color.White


        'Categorie utenti
        For Each objTMP As CDati.DatCategoriaBitWise In MMain.NT.Sistema.CategorieUtenti
            Me.RepositoryItemCheckedComboBoxEdit1.Items.Add(objTMP.NomeCategoria)
        Next
        ' Starts visibility at the string form of the value 1, which Visualizzabile converts back
        ' to a number when read.
        Me.row9.Properties.Value = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, 1)

    End Sub

    Sub AggiornaFormatoPagina()
        Try
            ' Exits before committing the grid editor, so while BloccaAggiorna is set not even
            ' pending grid edits are posted.
            If BloccaAggiorna = True Then Exit Sub
            Me.VGridControl2.CloseEditor()
            Me.VGridControl2.PostEditor()

            ' Reassigns the continuous-form flag to itself through the property setter, which
            ' rewrites row13 inside a data update.
            Me.ModuloContinuo = Me.row13.Properties.Value
            ' Without a height there is nothing to apply and the blocks keep their current page
            ' setup; width gets no such check.
            If IsNothing(Me.row6.Properties.Value) Then Exit Sub
            For Each objBlk As CBloccoEditor In Me.Blocchi
                ' All blocks get the same page size, orientation and margins, read as millimetres
                ' because the constructor set each block's PageUnit to Millimeter.
                objBlk.Testo.PageSize.Height = Me.row6.Properties.Value
                objBlk.Testo.PageSize.Width = Me.row5.Properties.Value
                objBlk.Testo.Landscape = Me.InOrizzontale

                objBlk.Testo.PageMargins.Top = Me.row1.Properties.Value
                objBlk.Testo.PageMargins.Bottom = Me.row2.Properties.Value
                ' Left comes from row4 and right from row3, the rows captioned MARGINLEFT and
                ' MARGINRIGHT.
                objBlk.Testo.PageMargins.Left = Me.row4.Properties.Value
                objBlk.Testo.PageMargins.Right = Me.row3.Properties.Value
            Next
        Catch ex As Exception
            ' Exceptions from .NET normally carry a negative HResult, which is the failure bit of
            ' an HRESULT. Every exception is shown, whatever its code.
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Called by the constructor and, through FineRidimensionamento, by each block's helper when
    ''' the mouse leaves the block, so the final layout after a drag is settled here.
    ''' </summary>
    Public Sub FineRidimensiona()
        ' A runtime error in any statement is skipped and execution continues with the next one,
        ' so one failing block does not stop the layout of the others.
        On Error Resume Next
        Dim YY As Integer = 0
        ' Visible blocks are stacked from y = 0 with no gaps, each at least 30 pixels high; blocks
        ' with Visibile False are hidden and take no space. With heights 200, 200, 20, 200, 200
        ' the third is raised to 30, the tops become 0, 200, 400, 430, 630, and YY ends at 830.
        For Each objB As CBloccoEditor In Me.Blocchi
            If objB.Visibile = True Then
                objB.Visible = True
                objB.Top = YY
                If objB.Height < 30 Then objB.Height = 30
                YY = objB.Top + objB.Height
            Else
                objB.Visible = False
            End If
        Next
        ' The container gets 1000 pixels of room below the last block, so with YY = 830 it becomes
        ' 1830 high.
        Contenitore.Height = YY + 1000
        Me.TestoTemplate.Left = 0
        Me.TestoTemplate.Top = Contenitore.Height
        Me.TestoTemplate.Width = 1
        Me.TestoTemplate.Height = 1
    End Sub

    ''' <summary>
    ''' Restituisce un elenco dei campi utilizzati all'interno del testo, relativi alla tabella specificata
    ''' </summary>
    ''' <param name="NomeTabella">Nome della tabella o della funzione di cui restituire l'elenco dei campi</param>
    Public Function TrovaCampi(NomeTabella As String, ByRef errore As CPocketSell.CErrore) As List(Of String) Implements IEditorStampa.TrovaCampi
        ' The caller's error object is reset before the scan; on any exception it receives code
        ' E222 and the exception message, and the function returns Nothing instead of a partial
        ' list.
        errore.Reset()
        Try
            NomeTabella = LCase(NomeTabella)
            Dim ListaCampi As New List(Of String)
            For Each objBlocco As CBloccoEditor In Me.Blocchi
                For I As Integer = 0 To objBlocco.Testo.TextFields.Count - 1
                    ' Each text field's Name is parsed as a JSON object; a Name that is not valid
                    ' JSON, or lacks a key read below, raises an exception that ends the whole
                    ' scan, while a parse giving Nothing just skips the field.
                    Dim oggetto As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(CType(objBlocco.Testo.TextFields(I), TXTextControl.TextField).Name)
                    If IsNothing(oggetto) = False Then
                        ' Text fields whose NC starts with "$" or "<" are never listed, whatever
                        ' their NT; the NT match ignores case because both sides pass through
                        ' LCase.
                        If Mid(oggetto("NC").ToString, 1, 1) <> "$" And Mid(oggetto("NC").ToString, 1, 1) <> "<" Then
                            If NomeTabella = LCase(oggetto("NT").ToString) Then
                                ' Duplicates are kept: a field used twice in the blocks appears
                                ' twice in the result.
                                ListaCampi.Add(oggetto("NC").ToString)
                            End If
                        End If
                    End If
                Next

                For I As Integer = 0 To objBlocco.Testo.Images.Count - 1
                    Dim oggetto As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(CType(objBlocco.Testo.Images(I), TXTextControl.Image).Name)
                    If IsNothing(oggetto) = False Then
                        ' For images, a non-empty NC is the only filter; the "$" and "<" test
                        ' applies to text fields only.
                        If oggetto("NC").ToString <> "" Then
                            'allora è una immagine associata a un campo 
                            If NomeTabella = LCase(oggetto("NT").ToString) Then
                                ListaCampi.Add(oggetto("NC").ToString)
                            End If
                        End If
                    End If
                Next
            Next
            Return ListaCampi
        Catch ex As Exception
            errore.CodiceErrore = "E222"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Removes from each block the text fields and images that TrovaCampi would list for
    ''' NomeTabella, using the same tests. Returns True when the scan completes; on an exception
    ''' errore gets E223 and False is returned, and fields already removed stay removed.
    ''' </summary>
    Public Function EliminaCampi(NomeTabella As String, ByRef errore As CPocketSell.CErrore) As Boolean Implements IEditorStampa.EliminaCampi
        errore.Reset()
        Try
            'Scandisco tutto e tolgo tutti i campi relativi a quella tabella
            NomeTabella = LCase(NomeTabella)
            Dim LoopCont As Boolean = False
            For Each objBlocco As CBloccoEditor In Me.Blocchi
                LoopCont = True
                ' Removing from a collection while walking it by index would skip or overrun
                ' items, so after each removal the For loop is left and the scan restarts at index
                ' 0; the While ends after a full pass with no removal, so three matching fields
                ' cost four passes.
                While LoopCont
                    LoopCont = False
                    For I As Integer = 0 To objBlocco.Testo.TextFields.Count - 1
                        Dim OggettoTX As TXTextControl.TextField = objBlocco.Testo.TextFields(I)
                        Dim oggetto As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(OggettoTX.Name)
                        If IsNothing(oggetto) = False Then
                            If Mid(oggetto("NC").ToString, 1, 1) <> "$" And Mid(oggetto("NC").ToString, 1, 1) <> "<" Then
                                If NomeTabella = LCase(oggetto("NT").ToString) Then
                                    objBlocco.Testo.TextFields.Remove(OggettoTX)
                                    LoopCont = True
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End While

                ' Same restart-after-removal scheme, applied to the images of the current block.
                LoopCont = True
                While LoopCont
                    LoopCont = False
                    For I As Integer = 0 To objBlocco.Testo.Images.Count - 1
                        Dim OggettoTX As TXTextControl.Image = objBlocco.Testo.Images(I)
                        Dim oggetto As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(OggettoTX.Name)
                        If IsNothing(oggetto) = False Then
                            If oggetto("NC").ToString <> "" Then
                                'allora è una immagine associata a un campo 
                                If NomeTabella = LCase(oggetto("NT").ToString) Then
                                    objBlocco.Testo.Images.Remove(OggettoTX)
                                    LoopCont = True
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End While

            Next

            Return True
        Catch ex As Exception
            errore.CodiceErrore = "E223"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' sender is the combo editor; its selected item is a paper name and so a key of FormatiPagina,
    ''' since the constructor added each combo item together with its dictionary entry.
    ''' </summary>
    Private Sub RepositoryItemComboBox1_EditValueChanged(sender As Object, e As EventArgs) Handles RepositoryItemComboBox1.EditValueChanged
        Dim obj As DevExpress.XtraEditors.ComboBoxEdit = sender
        Me.row.Properties.Value = obj.SelectedItem
        ' Width and height come from the millimetre values rounded to whole numbers, e.g. 210.058
        ' becomes 210.
        Me.row5.Properties.Value = Math.Round(Me.FormatiPagina(obj.SelectedItem)("WMM"), 0)
        Me.row6.Properties.Value = Math.Round(Me.FormatiPagina(obj.SelectedItem)("HMM"), 0)
        Me.KindPagina = Me.FormatiPagina(obj.SelectedItem)("KIND")
        ' Applies the new size at once; VGridControl2_RowChanged can also trigger the same update
        ' when these rows change.
        AggiornaFormatoPagina()
    End Sub

    Private Sub RepositoryItemSpinEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles RepositoryItemSpinEdit1.EditValueChanged
        Dim obj As DevExpress.XtraEditors.SpinEdit = sender
        ' Writes to whichever grid row has focus, so this one spin editor serves any numeric row
        ' that uses it.
        Me.VGridControl2.FocusedRow.Properties.Value = obj.Value
        AggiornaFormatoPagina()
    End Sub

    Private Sub RepositoryItemCheckEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles RepositoryItemCheckEdit1.EditValueChanged
        Dim obj As DevExpress.XtraEditors.CheckEdit = sender
        ' Both the row and the property are written; the property setter writes row7 again inside
        ' a data update.
        Me.row7.Properties.Value = obj.Checked
        Me.InOrizzontale = obj.Checked
        AggiornaFormatoPagina()
    End Sub

    Private Sub RepositoryItemCheckEdit2_EditValueChanged(sender As Object, e As EventArgs) Handles RepositoryItemCheckEdit2.EditValueChanged
        Dim obj As DevExpress.XtraEditors.CheckEdit = sender
        Me.row13.Properties.Value = obj.Checked
        Me.ModuloContinuo = obj.Checked
        AggiornaFormatoPagina()
    End Sub


    ''' <summary>
    ''' A block text must be selected first; otherwise an error message is shown and nothing is
    ''' inserted. Oggetto(2) and Oggetto(3) are passed as they are to ElencoStampe.InserisciCampo,
    ''' which reports failure through MMain.Errore.
    ''' </summary>
    Private Sub CSelettoreCampo1_ClickRiga(Selettore As CSelettoreCampo, Riga As DataRow, ParamArray Oggetto() As Object) Handles CSelettoreCampo1.ClickRiga
        If IsNothing(Me.TestoSelezionato) = True Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("POSSECTWHEREINFIELD"))
            Exit Sub
        End If
        If Me.ElencoStampe.InserisciCampo(Me.TestoSelezionato, Oggetto(2), Oggetto(3), MMain.Errore) = False Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End If
    End Sub

    Private Sub VGridControl2_RowChanged(sender As Object, e As DevExpress.XtraVerticalGrid.Events.RowChangedEventArgs) Handles VGridControl2.RowChanged
        ' Only format, width and height changes trigger an update here; other rows reach
        ' AggiornaFormatoPagina only through the editor handlers above.
        If e.Row.Equals(Me.row) = True Or e.Row.Equals(Me.row5) = True Or e.Row.Equals(Me.row6) = True Then
            Me.AggiornaFormatoPagina()
        End If
    End Sub

#Region " CLASSI INTERNE "

    ''' <summary>
    ''' Attaches to one control through WithEvents and lets the user resize it by dragging its
    ''' bottom edge: MouseDown and MouseUp track the left button, MouseMove marks the edge and
    ''' performs the drag, and MouseLeave ends the gesture by raising FineRidimensionamento. While
    ''' BloccaRidimensionamento is True all four handlers return at once.
    ''' </summary>
    Friend Class RidimensionaBlocco
        Private Enum EdgeEnum
            None
            Right
            Left
            Top
            Bottom
            TopLeft
        End Enum

        Public Event FineRidimensionamento()
        Public BloccaRidimensionamento As Boolean = False
        Private WithEvents mControl As System.Windows.Forms.Control
        Private mMouseDown As Boolean = False
        Private mEdge As EdgeEnum = EdgeEnum.None
        ''' <summary>
        ''' Thickness in pixels of the bottom grab zone and of the red strip drawn over it.
        ''' </summary>
        Private mWidth As Integer = 4
        Private mOutlineDrawn As Boolean = False
        Private _blocchi As List(Of CBloccoEditor)

        ''' <summary>
        ''' Must be set before the first MouseMove, which indexes this list; the CEditorStampa
        ''' constructor assigns its shared Blocchi list to each helper.
        ''' </summary>
        Public WriteOnly Property Blocchi As List(Of CBloccoEditor)
            Set(value As List(Of CBloccoEditor))
                _blocchi = value
            End Set
        End Property

        Public Sub New(ByVal Control As Windows.Forms.Control)
            mControl = Control
        End Sub

        Private Sub mControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mControl.MouseDown
            If BloccaRidimensionamento = True Then Exit Sub
            If e.Button = MouseButtons.Left Then
                mMouseDown = True
            End If
        End Sub

        Private Sub mControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mControl.MouseUp
            If BloccaRidimensionamento = True Then Exit Sub
            mMouseDown = False
        End Sub

        Private Sub mControl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mControl.MouseMove
            If BloccaRidimensionamento = True Then Exit Sub
            Dim ctl As Control = sender
            Dim g As System.Drawing.Graphics
            Dim idx As Integer
            ' Paints straight onto the control's surface, so the strip lasts only until the next
            ' Refresh.
            g = ctl.CreateGraphics

            Select Case mEdge
                Case EdgeEnum.Bottom
                    'draw a horizontal line
                    g.FillRectangle(Brushes.IndianRed, 0, ctl.Height - mWidth, ctl.Width, mWidth)
                    mOutlineDrawn = True
                Case EdgeEnum.None
                    If mOutlineDrawn Then
                        ' Refreshes once when the cursor leaves the edge, to erase the strip, then
                        ' stops refreshing until a strip is drawn again.
                        ctl.Refresh()
                        mOutlineDrawn = False
                    End If
            End Select
            g.Dispose()

            ' mMouseDown is And-ed bitwise with the edge value: True counts as -1, so -1 And 4
            ' (Bottom) gives 4, non-zero, while False gives 0; the test holds whenever the button
            ' is down and mEdge is not None.
            If mMouseDown And CInt(mEdge) Then
                ctl.SuspendLayout()
                Select Case mEdge
                    Case EdgeEnum.Bottom
                        ' The height expression reduces to e.Y, so the new height is the cursor's
                        ' distance from the control's top: dragging to y = 150 on a 200-pixel
                        ' block makes it 150 high.
                        ctl.SetBounds(ctl.Left, ctl.Top, ctl.Width, ctl.Height - (ctl.Height - e.Y))
                End Select
                ctl.Refresh()
                ctl.ResumeLayout()
            Else
                ' mEdge changes only while no drag is running, so a started drag continues even
                ' when the cursor leaves the grab zone. With mWidth 4 the zone is y > Height - 5;
                ' on a 200-pixel block that is y from 196 to 199.
                If e.Y > (ctl.Height - (mWidth + 1)) Then
                    ctl.Cursor = Cursors.HSplit
                    mEdge = EdgeEnum.Bottom
                Else
                    ctl.Cursor = Cursors.Default
                    mEdge = EdgeEnum.None
                End If
            End If

            ' Runs on every mouse move, drag or not: it stores the control's height in its block's
            ' AltezzaBlocco and moves each later block in the list to sit right under its
            ' predecessor.
            idx = 0
            For I As Integer = 0 To Me._blocchi.Count - 1
                If Me._blocchi(I).Equals(ctl) Then
                    Me._blocchi(I).AltezzaBlocco = ctl.Height
                    idx = I + 1
                    Exit For
                End If
            Next
            ' idx is one past the resized block, so blocks above it keep their positions.
            For I As Integer = idx To Me._blocchi.Count - 1
                Me._blocchi(I).Top = Me._blocchi(I - 1).Top + Me._blocchi(I - 1).Height
            Next

        End Sub

        ''' <summary>
        ''' Leaving the control resets the edge, clears any strip and raises FineRidimensionamento,
        ''' which CEditorStampa handles with FineRidimensiona to apply the 30-pixel minimum and
        ''' restack the blocks.
        ''' </summary>
        Private Sub mControl_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.MouseLeave
            If BloccaRidimensionamento = True Then Exit Sub
            Dim ctl As Control = sender
            mEdge = EdgeEnum.None
            ctl.Refresh()
            RaiseEvent FineRidimensionamento()
        End Sub

    End Class

#End Region

End Class
