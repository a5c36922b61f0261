' A user control for editing a label print layout. A vertical property grid holds the page and
' label sizes, the margins, the title, the border flag and the user-category visibility, and a
' text-editing control named Testo holds the label content. Most properties read or write one grid
' row directly. The constructor fills the paper-format list from the default printer, seeds
' defaults and translates captions. Any grid cell change copies the label section's size and
' margins onto Testo's page. Right-click events delegate menu building to ElencoStampe, so it must
' be assigned before the user interacts with the text control.
Imports DevExpress.XtraTab
Imports Newtonsoft.Json

Partial Class CEditorEtichetta
    Inherits UserControl
    Implements IEditorStampa

    Public Property ModuloContinuo As Boolean = False Implements IEditorStampa.ModuloContinuo
    Public Property ElencoStampe As CElencoStampe = Nothing Implements IEditorStampa.ElencoStampe
    Public Property Bordo As Boolean
        Get
            ' Close and post the active cell editor so that a value the user is still typing is
            ' committed to the row before it is read. Without this, the getter would return the
            ' previous value. Every grid-backed getter below repeats this pair.
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            ' CBool of an empty row value gives False, so an unset border row reads as no border.
            Return CBool(row16.Properties.Value)
        End Get
        Set(value As Boolean)
            ' The write is bracketed by BeginDataUpdate/EndDataUpdate so the grid refreshes once
            ' after the value is stored. Every grid-backed setter below uses the same pattern.
            VGridControl2.BeginDataUpdate()
            row16.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property

    ''' <summary>
    ''' Row9 stores the selected category names as text in a checked combo, but the property exposes
    ''' them as a numeric bit mask. The getter converts text to mask through
    ''' DB.GeneraBitWiseCategorieUtenti, and the setter converts mask to text through
    ''' DB.GeneraStringaCategorieUtenti, both against NT.Sistema.
    ''' </summary>
    Public Property Visualizzabile As Double Implements IEditorStampa.Visualizzabile
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return DB.GeneraBitWiseCategorieUtenti(NT.Sistema, CStr(row9.Properties.Value))
        End Get
        Set(value As Double)
            VGridControl2.BeginDataUpdate()
            row9.Properties.Value = DB.GeneraStringaCategorieUtenti(NT.Sistema, value)
            VGridControl2.EndDataUpdate()
        End Set
    End Property

    ''' <summary>
    ''' The property reads and replaces the designer-created selector field itself. Because that
    ''' field has a Handles clause on ClickRiga, assigning a new selector moves the handler to the
    ''' new instance.
    ''' </summary>
    Public Property SelettoreCampo As CSelettoreCampo Implements IEditorStampa.SelettoreCampo
        Get
            Return CSelettoreCampo1
        End Get
        Set(value As CSelettoreCampo)
            CSelettoreCampo1 = value
        End Set
    End Property

    Public Property PaginaTAB As XtraTabPage = Nothing Implements IEditorStampa.PaginaTAB
    Public Property NomeTabellaPadre As String = "" Implements IEditorStampa.NomeTabellaPadre

    ''' <summary>
    ''' The property returns this same list instance rather than a copy, so callers that add
    ''' dictionaries to it change this control's state directly.
    ''' </summary>
    Public _StringheSQL As New List(Of Dictionary(Of String, Object))
    Public Property StringheSQL As List(Of Dictionary(Of String, Object)) Implements IEditorStampa.StringheSQL
        Get
            Return _StringheSQL
        End Get
        Set(value As List(Of Dictionary(Of String, Object)))
            _StringheSQL = value
        End Set
    End Property

    Public Property NomeStampa As String Implements IEditorStampa.NomeStampa
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return CStr(row8.Properties.Value)
        End Get
        Set(value As String)
            VGridControl2.BeginDataUpdate()
            row8.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property
    ''' <summary>
    ''' Unlike most properties here, GGUID is a plain backing field and has no grid row.
    ''' </summary>
    Private _GGUID As String = ""
    Public Property GGUID As String Implements IEditorStampa.GGUID
        Get
            Return _GGUID
        End Get
        Set(value As String)
            _GGUID = value
        End Set
    End Property
    Public Property NomeFormatoPagina As String Implements IEditorStampa.NomeFormatoPagina
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            ' Row holds the paper-format name chosen from the combo that the constructor fills
            ' with FormatiPagina keys.
            Return CStr(row.Properties.Value)
        End Get
        Set(value As String)
            VGridControl2.BeginDataUpdate()
            row.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property

    ''' <summary>
    ''' KindPagina is not linked to any grid row. It only changes when the constructor or a caller
    ''' assigns it.
    ''' </summary>
    Private _KindPagina As String = "A4"
    Public Property KindPagina As String Implements IEditorStampa.KindPagina
        Get
            Return _KindPagina
        End Get
        Set(value As String)
            _KindPagina = value
        End Set
    End Property

    ''' <summary>
    ''' The label dimensions (row10 width, row11 height) and label margins (rows 12 to 15) are
    ''' separate from the page rows. Only the label rows are pushed onto Testo by
    ''' AggiornaFormatoEtichetta.
    ''' </summary>
    Public Property AltezzaEtichetta As Long
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            ' CLng turns an empty cell into 0 and throws on text that is not numeric. The same
            ' holds for every Long property here.
            Return CLng(row11.Properties.Value)
        End Get
        Set(value As Long)
            VGridControl2.BeginDataUpdate()
            row11.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property

    Public Property LarghezzaEtichetta As Long
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return CLng(row10.Properties.Value)
        End Get
        Set(value As Long)
            VGridControl2.BeginDataUpdate()
            row10.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property

    ''' <summary>
    ''' Page height and width (row6, row5) are seeded in the constructor from the chosen paper
    ''' format, in whole millimetres.
    ''' </summary>
    Public Property AltezzaPagina As Long Implements IEditorStampa.AltezzaPagina
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return CLng(row6.Properties.Value)
        End Get
        Set(value As Long)
            VGridControl2.BeginDataUpdate()
            row6.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property
    Public Property LarghezzaPagina As Long Implements IEditorStampa.LarghezzaPagina
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return CLng(row5.Properties.Value)
        End Get
        Set(value As Long)
            VGridControl2.BeginDataUpdate()
            row5.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property
    ''' <summary>
    ''' Page margins live in rows 1 to 4, which are distinct from the label margins in rows 12 to
    ''' 15.
    ''' </summary>
    Public Property MargineSuperiore As Long Implements IEditorStampa.MargineSuperiore
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return CLng(row1.Properties.Value)
        End Get
        Set(value As Long)
            VGridControl2.BeginDataUpdate()
            row1.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property

    Public Property MargineSuperioreEtichetta As Long
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return CLng(row12.Properties.Value)
        End Get
        Set(value As Long)
            VGridControl2.BeginDataUpdate()
            row12.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property

    Public Property MargineDestroEtichetta As Long
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return CLng(row15.Properties.Value)
        End Get
        Set(value As Long)
            VGridControl2.BeginDataUpdate()
            row15.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property

    Public Property MargineSinistroEtichetta As Long
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return CLng(row14.Properties.Value)
        End Get
        Set(value As Long)
            VGridControl2.BeginDataUpdate()
            row14.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property

    Public Property MargineInferioreEtichetta As Long
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return CLng(row13.Properties.Value)
        End Get
        Set(value As Long)
            VGridControl2.BeginDataUpdate()
            row13.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property

    Public Property MargineInferiore As Long Implements IEditorStampa.MargineInferiore
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return CLng(row2.Properties.Value)
        End Get
        Set(value As Long)
            VGridControl2.BeginDataUpdate()
            row2.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property

    Public Property MargineDestro As Long Implements IEditorStampa.MargineDestro
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return CLng(row3.Properties.Value)
        End Get
        Set(value As Long)
            VGridControl2.BeginDataUpdate()
            row3.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property
    Public Property MargineSinistro As Long Implements IEditorStampa.MargineSinistro
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return CLng(row4.Properties.Value)
        End Get
        Set(value As Long)
            VGridControl2.BeginDataUpdate()
            row4.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property

    Public Property InOrizzontale As Boolean Implements IEditorStampa.InOrizzontale
        Get
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Return CBool(row7.Properties.Value)
        End Get
        Set(value As Boolean)
            VGridControl2.BeginDataUpdate()
            row7.Properties.Value = value
            VGridControl2.EndDataUpdate()
        End Set
    End Property
    ''' <summary>
    ''' Property initializers run before the constructor body, so this translated default already
    ''' exists when the constructor copies it into the title row (row8). After that, NomeStampa
    ''' reads row8, not this property.
    ''' </summary>
    Public Property TitoloStampa As String = NT.TR("PRINTER") Implements IEditorStampa.TitoloStampa

    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        XtraTabControl1.ShowTabHeader = DevExpress.Utils.DefaultBoolean.[False]
        ' Testo works in millimetres, so the 100 and 10 values below mean a 100 × 100 mm label
        ' with 10 mm margins. These match the grid defaults set for rows 10 to 15.
        Testo.PageUnit = TXTextControl.MeasuringUnit.Millimeter

        Testo.PageSize.Height = 100
        Testo.PageSize.Width = 100

        Testo.PageMargins.Top = 10
        Testo.PageMargins.Bottom = 10
        Testo.PageMargins.Left = 10
        Testo.PageMargins.Right = 10

        RepositoryItemComboBox1.Items.Clear()
        FormatiPagina.Clear()
        Dim NP As New Drawing.Printing.PrintDocument
        ' PaperSizes come from the default printer. When no valid printer exists, a single size
        ' named FormatoStandardStampa measuring 827 × 1169 hundredths of an inch is used instead,
        ' so the list always has at least one entry in that case.
        For Each Formato As Drawing.Printing.PaperSize In If(NP.PrinterSettings.IsValid, NP.PrinterSettings.PaperSizes, New Drawing.Printing.PrinterSettings.PaperSizeCollection({New Drawing.Printing.PaperSize(FormatoStandardStampa, 827, 1169)}))
            ' Sizes that repeat an already-seen paper name are skipped, so the first size with a
            ' given name wins.
            If Not FormatiPagina.ContainsKey(Formato.PaperName) Then
                Dim F As New Dictionary(Of String, Object)
                F.Add("NOME", Formato.PaperName)
                F.Add("KIND", Formato.Kind)
                F.Add("H", Formato.Height)
                F.Add("W", Formato.Width)
                F.Add("HMM", (Formato.Height * 0.254))
                F.Add("WMM", (Formato.Width * 0.254))
                FormatiPagina.Add(Formato.PaperName, F)
                RepositoryItemComboBox1.Items.Add(Formato.PaperName)
            End If
        Next
        ' The standard format is preferred together with KindStandardStampa. Otherwise the first
        ' key in FormatiPagina is used, which requires at least one format to exist.
        If FormatiPagina.ContainsKey(FormatoStandardStampa) Then
            row.Properties.Value = FormatoStandardStampa
            NomeFormatoPagina = FormatoStandardStampa
            KindPagina = KindStandardStampa
            row5.Properties.Value = Math.Round(FormatiPagina(FormatoStandardStampa)("WMM"), 0)
            row6.Properties.Value = Math.Round(FormatiPagina(FormatoStandardStampa)("HMM"), 0)
        Else
            Dim Chiavi As New List(Of String)(FormatiPagina.Keys)
            row.Properties.Value = FormatiPagina(Chiavi(0))("NOME")
            NomeFormatoPagina = FormatiPagina(Chiavi(0))("NOME")
            KindPagina = FormatiPagina(Chiavi(0))("KIND")
            row5.Properties.Value = Math.Round(FormatiPagina(Chiavi(0))("WMM"), 0)
            row6.Properties.Value = Math.Round(FormatiPagina(Chiavi(0))("HMM"), 0)
        End If
        ' These are the default page margins of 10 mm each, followed by the default label size and
        ' label margins that mirror Testo's initial page setup.
        row1.Properties.Value = 10
        row2.Properties.Value = 10
        row3.Properties.Value = 10
        row4.Properties.Value = 10

        row10.Properties.Value = 100
        row11.Properties.Value = 100
        row12.Properties.Value = 10
        row13.Properties.Value = 10
        row14.Properties.Value = 10
        row15.Properties.Value = 10
        row8.Properties.Value = TitoloStampa


        category1.Properties.Caption = NT.TR("PRINTER")
        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        TableLayoutPanel2.BackColor = NT.ColoreSfondo
        category.Properties.Caption = NT.TR("PAGE")
        row.Properties.Caption = NT.TR("FORMAT")
        row5.Properties.Caption = NT.TR("WIDTH")
        row6.Properties.Caption = NT.TR("HEIGHT")
        row7.Properties.Caption = NT.TR("LANDSCAPE")
        row1.Properties.Caption = NT.TR("MARGINTOP")
        row2.Properties.Caption = NT.TR("MARGINBOTTOM")
        row3.Properties.Caption = NT.TR("MARGINRIGHT")
        row4.Properties.Caption = NT.TR("MARGINLEFT")

        category1.Properties.Caption = NT.TR("PRINTER")
        row8.Properties.Caption = NT.TR("TITLE")
        row9.Properties.Caption = NT.TR("DISPLAYABLE")
        row16.Properties.Caption = NT.TR("LABELEDGE")

        category2.Properties.Caption = NT.TR("LABEL")
        row10.Properties.Caption = NT.TR("WIDTH")
        row11.Properties.Caption = NT.TR("HEIGHT")
        row12.Properties.Caption = NT.TR("MARGINTOP")
        row13.Properties.Caption = NT.TR("MARGINBOTTOM")
        row14.Properties.Caption = NT.TR("MARGINLEFT")
        row15.Properties.Caption = NT.TR("MARGINRIGHT")

        ' The checked combo lists category names in NT.Sistema.CategorieUtenti order. Row9 then
        ' starts as the text for mask 1.
        For Each Categoria As CDati.DatCategoriaBitWise In NT.Sistema.CategorieUtenti
            RepositoryItemCheckedComboBoxEdit1.Items.Add(Categoria.NomeCategoria)
        Next
        row9.Properties.Value = DB.GeneraStringaCategorieUtenti(NT.Sistema, 1)
        ' Attaching the status, ruler and button bars lets Testo drive them itself.
        Testo.StatusBar = StatusBar1
        Testo.RulerBar = RulerBar1
        Testo.ButtonBar = ButtonBar1
    End Sub

    ''' <summary>
    ''' TestoSelezionato is a plain field, independent of Testo. Nothing in this control assigns it.
    ''' </summary>
    Private _TestoSelezionato As TXTextControl.TextControl = Nothing
    Public Property TestoSelezionato As TXTextControl.TextControl Implements IEditorStampa.TestoSelezionato
        Get
            Return _TestoSelezionato
        End Get
        Set(value As TXTextControl.TextControl)
            _TestoSelezionato = value
        End Set
    End Property


    ''' <summary>
    ''' DockC reads and writes the control's own Dock.
    ''' </summary>
    Public Property DockC As DockStyle Implements IEditorStampa.DockC
        Get
            Return Dock
        End Get
        Set(value As DockStyle)
            Dock = value
        End Set
    End Property

    ''' <summary>
    ''' The outer key is the paper name. Each inner dictionary holds NOME, KIND, H and W (hundredths
    ''' of an inch) plus HMM and WMM (millimetres).
    ''' </summary>
    Private FormatiPagina As New Dictionary(Of String, Dictionary(Of String, Object))

    ''' <summary>
    ''' TrovaCampi returns the NC value of every text field and image whose Name holds JSON with an
    ''' NT equal to NomeTabella, compared case-insensitively. Text fields come first, then images,
    ''' and duplicates are kept. On any exception, such as a Name that is not JSON or lacks NC or
    ''' NT, it returns Nothing with code E222B.
    ''' </summary>
    Public Function TrovaCampi(NomeTabella As String, ByRef errore As CPocketSell.CErrore) As List(Of String) Implements IEditorStampa.TrovaCampi
        errore.Reset()
        Try
            NomeTabella = LCase(NomeTabella)
            Dim Ris As New List(Of String)
            For Pos As Integer = 0 To Testo.TextFields.Count - 1
                Dim JSON As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Testo.TextFields(Pos).Name)
                If Not IsNothing(JSON) Then
                    ' Text fields whose NC starts with "$" or "<" are excluded. Mid with start 1
                    ' and length 1 yields that first character.
                    If Mid(JSON("NC").ToString(), 1, 1) <> "$" And Mid(JSON("NC").ToString(), 1, 1) <> "<" Then
                        If NomeTabella = LCase(JSON("NT").ToString()) Then
                            Ris.Add(JSON("NC").ToString())
                        End If
                    End If
                End If
            Next
            For pos As Integer = 0 To Testo.Images.Count - 1
                Dim JSON As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Testo.Images(pos).Name)
                If Not IsNothing(JSON) Then
                    ' For images, only those with an empty NC are excluded. The "$" and "<" rule
                    ' does not apply.
                    If JSON("NC").ToString() <> "" Then
                        If NomeTabella = LCase(JSON("NT").ToString()) Then
                            Ris.Add(JSON("NC").ToString())
                        End If
                    End If
                End If
            Next
            Return Ris
        Catch ex As Exception
            errore.CodiceErrore = "E222B"
            errore.MessaggioErrore = ex.Message

            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' EliminaCampi removes the text fields and images that TrovaCampi would report for the same
    ''' table, using identical matching rules. It returns True on success. On an exception it
    ''' returns False with code E223, and items removed before the failure stay removed.
    ''' </summary>
    Public Function EliminaCampi(NomeTabella As String, ByRef errore As CPocketSell.CErrore) As Boolean Implements IEditorStampa.EliminaCampi
        errore.Reset()
        Try
            NomeTabella = LCase(NomeTabella)
            Dim Cancellare As Boolean = False
            ' The flag starts True only so the loop runs at least once. Each pass removes at most
            ' one match.
            Cancellare = True
            While Cancellare
                Cancellare = False
                Dim TF As TXTextControl.TextField

                For Pos As Integer = 0 To Testo.TextFields.Count - 1
                    TF = Testo.TextFields(Pos)
                    Dim JSON As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(TF.Name)
                    If Not IsNothing(JSON) Then
                        If Mid(JSON("NC").ToString(), 1, 1) <> "$" And Mid(JSON("NC").ToString(), 1, 1) <> "<" Then
                            If NomeTabella = LCase(JSON("NT").ToString()) Then
                                Testo.TextFields.Remove(TF)
                                Cancellare = True
                                ' Removing an item shifts the indices and count that the For loop
                                ' was built on, so the scan restarts from the beginning. The outer
                                ' loop ends only after a full pass removes nothing.
                                Exit For
                            End If
                        End If
                    End If
                Next
            End While


            ' The same remove-one-and-rescan approach is applied to images.
            Cancellare = True
            While Cancellare
                Cancellare = False

                For Pos As Integer = 0 To Testo.Images.Count - 1
                    Dim TI As TXTextControl.Image = Testo.Images(Pos)
                    Dim JSON As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(TI.Name)
                    If Not IsNothing(JSON) Then
                        If JSON("NC").ToString() <> "" Then
                            If NomeTabella = LCase(JSON("NT").ToString()) Then
                                Testo.Images.Remove(TI)
                                Cancellare = True
                                Exit For
                            End If
                        End If
                    End If
                Next
            End While
            Return True
        Catch ex As Exception
            errore.CodiceErrore = "E223"
            errore.MessaggioErrore = ex.Message

            Return False
        End Try
    End Function

    Private Sub CSelettoreCampo1_ClickRiga(Selettore As CSelettoreCampo, Riga As DataRow, Oggetto() As Object) Handles CSelettoreCampo1.ClickRiga
        ' Oggetto(2) is the field to insert and Oggetto(3) is an integer argument for it.
        ' ElencoStampe inserts the field into Testo, and a False result shows the error message.
        If Not ElencoStampe.InserisciCampo(Testo, CType(Oggetto(2), CDati.CCampo), CInt(Oggetto(3)), Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
    End Sub

    Private Sub Testo_TextContextMenuOpening(sender As Object, e As TXTextControl.TextContextMenuEventArgs) Handles Testo.TextContextMenuOpening
        ' Cancelling the built-in context menu lets the right-click handlers below show the menus
        ' built by ElencoStampe instead.
        e.Cancel = True
    End Sub

    Private Sub Testo_ImageRightClicked(sender As Object, e As TXTextControl.ImageEventArgs) Handles Testo.ImageRightClicked
        Dim IMG As TXTextControl.Image = e.Image
        Dim Barcode As Boolean = False
        ' Only named images are parsed. A JSON name containing a BARCODE key selects the barcode
        ' menu, and any other image gets the image menu.
        If IMG.Name <> "" Then
            Dim JSON As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(IMG.Name)
            Barcode = JSON.ContainsKey("BARCODE")
        End If
        If Not Barcode Then
            ElencoStampe.ImpostaMenuPOP(Testo, CElencoStampe.TipoPop.Immagine, IMG)
        Else
            ElencoStampe.ImpostaMenuPOP(Testo, CElencoStampe.TipoPop.CodiceBarre, IMG)
        End If
    End Sub

    Private Sub Testo_MouseUp(sender As Object, e As MouseEventArgs) Handles Testo.MouseUp
        If e.Button = MouseButtons.Right Then
            ' Tables.GetItem() returns the table at the current input position, or Nothing. That
            ' result chooses between the table menu and the normal menu on right mouse release.
            If IsNothing(Testo.Tables.GetItem()) Then
                ElencoStampe.ImpostaMenuPOP(Testo, CElencoStampe.TipoPop.Normale, Nothing)
            Else
                ElencoStampe.ImpostaMenuPOP(Testo, CElencoStampe.TipoPop.Tabella, Nothing)
            End If
        End If
    End Sub

    Private Sub Testo_TextFrameRightClicked(sender As Object, e As TXTextControl.TextFrameEventArgs) Handles Testo.TextFrameRightClicked
        ' A right-clicked text frame always gets the frame menu, with no object passed.
        ElencoStampe.ImpostaMenuPOP(Testo, CElencoStampe.TipoPop.Frame, Nothing)
    End Sub

    Private Sub Testo_Changed(sender As Object, e As EventArgs) Handles Testo.Changed
    End Sub

    ''' <summary>
    ''' AggiornaFormatoEtichetta copies the label width, height and margins (rows 10 to 15) onto
    ''' Testo's page in millimetres. The page rows are not applied here. If a cell is not numeric or
    ''' Testo rejects a value, the message is shown and any assignments made before the failure stay
    ''' in effect.
    ''' </summary>
    Public Sub AggiornaFormatoEtichetta()
        Try
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Testo.PageSize.Width = CDbl(row10.Properties.Value)
            Testo.PageSize.Height = CDbl(row11.Properties.Value)

            Testo.PageMargins.Top = CDbl(row12.Properties.Value)
            Testo.PageMargins.Bottom = CDbl(row13.Properties.Value)
            Testo.PageMargins.Left = CDbl(row14.Properties.Value)
            Testo.PageMargins.Right = CDbl(row15.Properties.Value)
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    Private Sub VGridControl2_CellValueChanged(sender As Object, e As DevExpress.XtraVerticalGrid.Events.CellValueChangedEventArgs) Handles VGridControl2.CellValueChanged
        ' Every cell change reapplies the label layout, including changes to page-section rows
        ' that do not affect it.
        AggiornaFormatoEtichetta()
    End Sub
End Class
