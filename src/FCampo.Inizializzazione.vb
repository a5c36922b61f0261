' Builds the field editor dialog. The constructor fills VGridControl1 with translated captions and
' default choices for table, width, font, colors and user permissions, and loads the type,
' currency and date-format dictionaries from MMain.DB. CaricaTipologie then fills the type combo
' and assigns TipoCampoAttuale, whose setter rebuilds the parameter rows of VGridControl2. The
' Premuto handlers are click targets for hyperlink editors that the setter attaches to those rows.
' Each handler opens a modal dialog and, only when the dialog reports success, rebuilds one of the
' shared lists from the dialog's table. ResetCampo returns the form to a blank new field.
Partial Friend Class FCampo
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Parameter rows currently shown under category1. The TipoCampoAttuale setter empties and
    ''' refills it on every type change, and handlers find a specific row in it by its Tag, such as
    ''' "nomesottotabella".
    ''' </summary>
    Private ParametriCampo As New List(Of DevExpress.XtraVerticalGrid.Rows.EditorRow)

    Public CampoEliminato As Boolean = False
    Private placeholder As String = ""
    Private CampoCriptato As Boolean = False
    ''' <summary>
    ''' When True, CaricaTipologie lists only types whose group is NumeroIntero or Numero, and it
    ''' falls back to the decimal-number type instead of text.
    ''' </summary>
    Public PerEspressioni As Boolean = False

    ''' <summary>
    ''' Field data whose Parametri and Stile dictionaries the TipoCampoAttuale setter reads to
    ''' prefill parameter rows. It must already hold the saved field when the type is assigned, or
    ''' the rows show their defaults.
    ''' </summary>
    Private _Campo As New CDati.CCampo
    Public CampoCorretto As Boolean = False

    ''' <summary>
    ''' Keyed by the translated type label. Element 0 of each array is the CDati.TipoCampo and
    ''' element 1 is the CDati.GruppoCampi, as CaricaTipologie reads them.
    ''' </summary>
    Private ElencoTipoCampi As Dictionary(Of String, Object()) = New Dictionary(Of String, Object())
    ''' <summary>
    ''' Currency entries. Elements 0 and 1 are joined as "x - y" for the currency combo, and keys
    ''' are looked up with culture names such as CurrentCulture.Name.
    ''' </summary>
    Private ElencoTipoValute As Dictionary(Of String, Object()) = New Dictionary(Of String, Object())
    ''' <summary>
    ''' Date formats. Element 0 of each entry is the label shown in the format combo.
    ''' </summary>
    Private ElencoFormatiData As Dictionary(Of String, Object()) = New Dictionary(Of String, Object())

    Private _TipoCampoAttuale As CDati.TipoCampo = CDati.TipoCampo.Testo

    Private _DatoAggiuntivo As Boolean = False


    ''' <summary>
    ''' Name/gguid pairs cached when the list, tree or counter combo is first filled. A later
    ''' rebuild uses them to turn a saved gguid back into the displayed name without querying again.
    ''' </summary>
    Private Elenchi As New List(Of Object())
    Private Alberi As New List(Of Object())
    Private Contatori As New List(Of Object())

    ''' <summary>
    ''' Collections edited through the mapping, document-state and button dialogs. ResetCampo gives
    ''' most of them new empty lists and clears SottoAbbinamenti in place.
    ''' </summary>
    Private Abbinamenti As New List(Of Object)
    Private AbbinamentiNuovo As New List(Of Object)
    Private SottoAbbinamenti As New List(Of Object)
    Private StatiDocumento As New List(Of Object)
    Private AzioniPulsante As New List(Of Object)


    ''' <summary>
    ''' Rebuilds the type combo from ElencoTipoCampi in sorted key order and keeps the current
    ''' choice while it is still offered; otherwise it falls back to a default label. Assigning
    ''' TipoCampoAttuale at the end also rebuilds every parameter row.
    ''' </summary>
    Private Sub CaricaTipologie()
        ' Committing the active editors first makes row1's value the one the user last typed
        ' rather than the value from before the edit.
        VGridControl1.CloseEditor()
        VGridControl1.PostEditor()
        VGridControl2.CloseEditor()
        VGridControl2.PostEditor()

        Dim TipoSelezionato As String = CType(row1.Properties.Value, String)
        Dim SelezioneAttuale As Boolean = False

        RepositoryItemComboBox2.Items.Clear()
        Dim ElencoTipi As New List(Of String)(ElencoTipoCampi.Keys)

        ' Sorting puts the translated labels in alphabetical order. When the dictionary is empty,
        ' the combo stays empty and TipoCampoAttuale is not touched.
        ElencoTipi.Sort()
        If ElencoTipi.Count > 0 Then
            If Not PerEspressioni Then
                For Each Elemento As String In ElencoTipi
                    RepositoryItemComboBox2.Items.Add(Elemento)
                    If Elemento = TipoSelezionato Then
                        SelezioneAttuale = True
                    End If
                Next
                ' Example: if row1 holds a label that is not a key, row1 becomes TR("TEXT"). The
                ' lookup below needs that translated label to be a key of ElencoTipoCampi, or it
                ' throws KeyNotFoundException.
                If Not SelezioneAttuale Then
                    row1.Properties.Value = MMain.NT.TR("TEXT")
                    TipoCampoAttuale = ElencoTipoCampi(CType(row1.Properties.Value, String))(0)
                Else
                    row1.Properties.Value = TipoSelezionato
                    TipoCampoAttuale = ElencoTipoCampi(TipoSelezionato)(0)
                End If
            Else
                ' Example: a type whose element 1 is GruppoCampi.Numero is listed, and a text type
                ' is skipped. If the previous selection was a text type, row1 falls back to
                ' TR("DECIMALNUMBER").
                Dim PerTest As Boolean = False
                For Each Elemento As String In ElencoTipi
                    PerTest = False
                    If ElencoTipoCampi(Elemento)(1) = CDati.GruppoCampi.NumeroIntero Then PerTest = True
                    If ElencoTipoCampi(Elemento)(1) = CDati.GruppoCampi.Numero Then PerTest = True
                    If PerTest Then
                        RepositoryItemComboBox2.Items.Add(Elemento)
                        If Elemento = TipoSelezionato Then
                            SelezioneAttuale = True
                        End If
                    End If
                Next
                If Not SelezioneAttuale Then
                    row1.Properties.Value = MMain.NT.TR("DECIMALNUMBER")
                    TipoCampoAttuale = ElencoTipoCampi(CType(row1.Properties.Value, String))(0)
                Else
                    row1.Properties.Value = TipoSelezionato
                    TipoCampoAttuale = ElencoTipoCampi(TipoSelezionato)(0)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the field identity and replaces the dialog-edited lists, so no earlier mappings,
    ''' states or button actions carry over. It then blanks the label and name rows and reloads the
    ''' types through CaricaTipologie, which also rebuilds the parameter rows. BeginDataUpdate and
    ''' EndDataUpdate bracket the changes so the grid refreshes once.
    ''' </summary>
    Sub ResetCampo()
        Text = MMain.NT.TR("NEWFIELD")
        Campo.GGUID = ""
        Campo.NomeCampo = ""
        Campo.NomeTabella = ""


        AzioniPulsante = New List(Of Object)

        StatiDocumento = New List(Of Object)

        Abbinamenti = New List(Of Object)
        AbbinamentiNuovo = New List(Of Object)
        SottoAbbinamenti.Clear()

        Me.VGridControl1.BeginDataUpdate()

        row3.Properties.Value = "" 'NomeCampo
        row4.Properties.Value = "" 'NomeColonna
        row2.Properties.Value = ""

        CaricaTipologie()

        row.Properties.ReadOnly = False
        row1.Properties.ReadOnly = False
        Me.VGridControl1.EndDataUpdate()

    End Sub

    ''' <summary>
    ''' Fills the combos and defaults of VGridControl1 and loads ElencoTipoCampi, ElencoTipoValute
    ''' and ElencoFormatiData, which CaricaTipologie and the TipoCampoAttuale setter index later.
    ''' </summary>
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        LookAndFeel.SkinName = MMain.SkinFinestra
        Campo.GGUID = ""
        Dim ElencoTabelle As Dictionary(Of String, Double) = MMain.NT.Sistema.ElencoTabelle
        Dim ElencoNomi As New List(Of String)(ElencoTabelle.Keys)
        Dim VSalva As Boolean = False
        If ElencoNomi.Count > 0 Then
            For Each Elemento As String In ElencoNomi
                VSalva = True
                ' Example: a table named "SO_users" gives "so_" after LCase, so it is added only
                ' when MMain.NT.SuperU is True. Names without the "so_" or "lo_" prefix are always
                ' added.
                If LCase(Mid(Elemento, 1, 3)) = "so_" Or LCase(Mid(Elemento, 1, 3)) = "lo_" Then
                    If Not MMain.NT.SuperU Then VSalva = False Else VSalva = True
                End If
                If VSalva Then
                    RepositoryItemComboBox1.Items.Add(Elemento)
                End If
            Next
            ' Preselects the first key of ElencoTabelle in the dictionary's enumeration order.
            row.Properties.Value = ElencoNomi(0)
        End If

        ElencoTipoCampi = MMain.DB.ElencoTipoCampi(True)
        ElencoTipoValute = MMain.DB.ElencoTipoValute
        ElencoFormatiData = MMain.DB.ElencoFormatiData

        ' *** Larghezza auto
        RepositoryItemComboBox3.Items.Add(MMain.NT.TR("FULL"))
        RepositoryItemComboBox3.Items.Add(MMain.NT.TR("HALF"))
        RepositoryItemComboBox3.Items.Add(MMain.NT.TR("AQUARTER"))
        RepositoryItemComboBox3.Items.Add(MMain.NT.TR("ONEEIGHTH"))
        ' row5 starts at full width. Any later assignment of TipoCampoAttuale replaces it with
        ' that type's default width.
        row5.Properties.Value = MMain.NT.TR("FULL")

        row19.Properties.Value = 0


        RepositoryItemComboBox4.Items.Add(MMain.NT.TR("FONTNORMAL"))
        RepositoryItemComboBox4.Items.Add(MMain.NT.TR("FONTBOLD"))
        RepositoryItemComboBox4.Items.Add(MMain.NT.TR("FONTITALIC"))
        row6.Properties.Value = MMain.NT.TR("FONTNORMAL")
        row7.Properties.Value = MMain.NT.ColoreTestoCampo
        row8.Properties.Value = MMain.NT.ColoreSfondoCampo

        row18.Properties.Value = MMain.NT.ColoreEtichettaCampo

        row9.Properties.Value = MMain.NT.ColoreTestoColonna
        row10.Properties.Value = MMain.NT.ColoreSfondoColonna

        For Each Elemento As CDati.DatCategoriaBitWise In MMain.NT.Sistema.CategorieUtenti
            RepositoryItemCheckedComboBoxEdit1.Items.Add(Elemento.NomeCategoria)
        Next

        row11.Properties.Value = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, 1)
        row12.Properties.Value = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, 1)
        row13.Properties.Value = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, 1)

        row2.Properties.Value = ""

        row14.Properties.Value = True
        ' row16 is shown only when the system has admin options. row2 (field name) becomes
        ' editable and row13 stays visible only for MMain.NT.SuperU.
        If MMain.NT.Sistema.OpzioniAdmin Then
            row16.Visible = True
        Else
            row16.Visible = False
        End If

        If MMain.NT.SuperU Then
            row2.Properties.ReadOnly = False
        End If

        If Not MMain.NT.SuperU Then
            row13.Visible = False
        End If

        row17.Visible = False

        ' *** Lingua
        BackColor = MMain.NT.ColoreSfondoFinestre
        TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondoFinestre
        category.Properties.Caption = MMain.NT.TR("FIELDDATA")
        row.Properties.Caption = MMain.NT.TR("TABLENAME")
        row1.Properties.Caption = MMain.NT.TR("FIELDTYPE")
        row3.Properties.Caption = MMain.NT.TR("LABELFIELD")
        row4.Properties.Caption = MMain.NT.TR("LABELCOLUMN")
        row2.Properties.Caption = MMain.NT.TR("FIELDNAME")

        category2.Properties.Caption = MMain.NT.TR("STYLE")
        row15.Properties.Caption = MMain.NT.TR("OBLIGATORY")

        row16.Properties.Caption = MMain.NT.TR("FIELDDONE")

        row9.Properties.Caption = MMain.NT.TR("TEXTCOLORCOLUMN")
        row10.Properties.Caption = MMain.NT.TR("BACKCOLORCOLUMN")
        row14.Properties.Caption = MMain.NT.TR("VIEWCOLUMN")
        row5.Properties.Caption = MMain.NT.TR("WIDTH")

        row6.Properties.Caption = MMain.NT.TR("FONTSTYLE")
        row7.Properties.Caption = MMain.NT.TR("TEXTCOLORDETAIL")
        row8.Properties.Caption = MMain.NT.TR("BACKCOLORDETAIL")

        row18.Properties.Caption = MMain.NT.TR("COLORLABELDET")

        row19.Properties.Caption = MMain.NT.TR("HEIGHT")

        RepositoryItemComboBox5.Items.Add("")
        RepositoryItemComboBox5.Items.Add(MMain.NT.TR("YES"))
        RepositoryItemComboBox5.Items.Add(MMain.NT.TR("NO"))
        row20.Properties.Caption = MMain.NT.TR("PROCESSINGAI")

        category3.Properties.Caption = MMain.NT.TR("PERMITS")
        row11.Properties.Caption = MMain.NT.TR("DISPLAYABLE")
        row12.Properties.Caption = MMain.NT.TR("EDITABLE")
        row13.Properties.Caption = MMain.NT.TR("ELIMINATED")
        row17.Properties.Caption = MMain.NT.TR("ELIMINATED2")

        category1.Properties.Caption = MMain.NT.TR("PARAMETER")
        SimpleButton4.Text = MMain.NT.TR("OK")
        SimpleButton2.Text = MMain.NT.TR("GUIDE")
        SimpleButton2.Visible = MMain.DistributoreLanveBex
    End Sub

    ''' <summary>
    ''' Opens the mapping dialog between the chosen second sub-table and the current table. It
    ''' requires a non-empty field name without forbidden characters and a selected
    ''' "nomesottotabella" row, showing an error and returning early otherwise.
    ''' </summary>
    Private Sub PremutoAbbinamentiSottoSottoTabelle(sender As Object, e As EventArgs)
        VGridControl1.CloseEditor()
        VGridControl2.PostEditor()

        If row2.Properties.Value = "" Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("MISSINGFIELDNAME"))
            Exit Sub
        End If

        If MMain.NT.IsCaratteriVietati(CType(row2.Properties.Value, String)) Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("WRONGCHARFIELD"))
            Exit Sub
        End If

        Dim NomeTabella2 As String = ""

        ' The "nomesottotabella" row exists only while the type is SottoTabella. Without it,
        ' NomeTabella2 stays "" and the dialog opens with an empty child table name.
        For Each Elemento As DevExpress.XtraVerticalGrid.Rows.EditorRow In ParametriCampo
            If Elemento.Tag = "nomesottotabella" Then
                If Elemento.Properties.Value = "" Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTSECONDSUBTABLEM"))
                    Exit Sub
                Else
                    NomeTabella2 = CType(Elemento.Properties.Value, String)
                End If
            End If
        Next

        Dim NuovoAbbinamento As New FAbbinamenti
        NuovoAbbinamento.NomeCampoPadre = CType(row2.Properties.Value, String)
        NuovoAbbinamento.NomeTabellaPadre = CType(row.Properties.Value, String)
        ' The current SottoAbbinamenti are handed to the dialog as its starting mappings.
        NuovoAbbinamento.Abbinamenti = SottoAbbinamenti
        NuovoAbbinamento.NomeTabellaFiglio = NomeTabella2
        NuovoAbbinamento.Text = MMain.NT.TR("") & " " & NomeTabella2 & " " & MMain.NT.TR("TO") & " " & NuovoAbbinamento.NomeTabellaPadre

        NuovoAbbinamento.ShowDialog()
        ' The list is replaced only on success, so cancelling keeps the previous mappings. Each
        ' non-deleted grid row becomes a dictionary. Example: valori "a" and nomecampo "b" give
        ' FROM "a" and TO "b".
        If NuovoAbbinamento.AbbinamentoCorretto Then
            SottoAbbinamenti = New List(Of Object)
            Dim TabellazzaAbbinamenti As DataTable = NuovoAbbinamento.CTabella1.Griglia.DataSource
            For Each RigaDati As DataRow In TabellazzaAbbinamenti.Rows
                If RigaDati.RowState <> DataRowState.Deleted Then
                    Dim QuestoAbbinamento As New Dictionary(Of String, String)

                    QuestoAbbinamento.Add("FROM", CType(RigaDati.Item("valori"), String))
                    QuestoAbbinamento.Add("TO", CType(RigaDati.Item("nomecampo"), String))

                    SottoAbbinamenti.Add(QuestoAbbinamento)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Validation hook for an FSceltaSuTabella that compares every pair of non-deleted rows by
    ''' "nome". Example: names A, B, A make rows one and three clash, so an error is shown, Validato
    ''' is set to False, and the scan stops. With no duplicates, Validato is left unchanged.
    ''' </summary>
    Public Sub ValidazionePreChiusuraElencoStati(ByVal Finestra As FSceltaSuTabella)
        Dim tab As DataTable = Finestra.CTabella1.TabellaDati


        For Each rigaprincipale As DataRow In tab.Rows
            For Each rigadoppia As DataRow In tab.Rows
                If rigadoppia.RowState <> DataRowState.Deleted AndAlso rigaprincipale.RowState <> DataRowState.Deleted AndAlso (Not rigadoppia.Equals(rigaprincipale) And rigaprincipale("nome") = rigadoppia("nome")) Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("NODUOBLENAMESTATE"))
                    Finestra.Validato = False
                    Exit Sub
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Opens the button-actions dialog for the current table. On success, AzioniPulsante is rebuilt
    ''' from its table with one dictionary per row: "type" is a code chosen from the translated
    ''' action label, "desc" comes from "valore", and "param" comes from "tvalore".
    ''' </summary>
    Private Sub PremutoParametriPulsante(sender As Object, e As EventArgs)
        VGridControl1.CloseEditor()
        VGridControl1.PostEditor()
        VGridControl2.CloseEditor()
        VGridControl2.PostEditor()

        Dim NuovoStato As New FPulsante
        NuovoStato.nometabella = CType(Me.row.Properties.Value, String)
        NuovoStato.AzioniPulsante = AzioniPulsante
        NuovoStato.ShowDialog()

        If NuovoStato.ParametriPulsanteCorretti Then
            AzioniPulsante.Clear()


            For Each Riga As DataRow In NuovoStato.CTabella1.TabellaDati.Rows

                Dim NuovoParametro As New Dictionary(Of String, Object)

                ' Example: TR("LINK") gives type 1 and TR("OPENSECTION") gives type 8. A label
                ' that matches no case produces a dictionary with no "type" key.
                Select Case Riga.Item("azione")
                    Case MMain.NT.TR("NOTHINGB")
                        NuovoParametro.Add("type", 0)
                    Case MMain.NT.TR("LINK")
                        NuovoParametro.Add("type", 1)
                    Case MMain.NT.TR("SCRIPT")
                        NuovoParametro.Add("type", 2)
                    Case MMain.NT.TR("MATCH2")
                        NuovoParametro.Add("type", 3)
                    Case MMain.NT.TR("EXPRESSION2")
                        NuovoParametro.Add("type", 4)
                    Case MMain.NT.TR("NEWCARD")
                        NuovoParametro.Add("type", 5)
                    Case MMain.NT.TR("OPENSECTION")
                        NuovoParametro.Add("type", 8)
                End Select

                NuovoParametro.Add("desc", Riga.Item("valore"))
                NuovoParametro.Add("param", Riga.Item("tvalore"))

                AzioniPulsante.Add(NuovoParametro)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Opens the document-states dialog and, on success, rebuilds StatiDocumento with one
    ''' dictionary per row. The "movimentazioni" and "controlli" columns hold JSON arrays that
    ''' Newtonsoft parses into List(Of Object) under "mov" and "con".
    ''' </summary>
    Private Sub PremutoStatiDocumento(sender As Object, e As EventArgs)
        VGridControl1.CloseEditor()
        VGridControl1.PostEditor()
        VGridControl2.CloseEditor()
        VGridControl2.PostEditor()

        Dim NuovoStato As New FStatoDocumento
        NuovoStato.NomeTabella = CType(Me.row.Properties.Value, String)
        NuovoStato.StatiDocumenti = StatiDocumento
        NuovoStato.ShowDialog()

        If NuovoStato.StatiDocumentiCorretti Then
            StatiDocumento.Clear()


            For Each Riga As DataRow In NuovoStato.CTabella1.TabellaDati.Rows

                Dim NuovoStato1 As New Dictionary(Of String, Object)
                NuovoStato1.Add("gguid", Riga.Item("gguid"))
                NuovoStato1.Add("statename", Riga.Item("nomestato"))
                NuovoStato1.Add("def", Riga.Item("def"))
                NuovoStato1.Add("statecolor", Riga.Item("colore"))
                NuovoStato1.Add("mov", Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of Object))(CStr(Riga.Item("movimentazioni"))))
                NuovoStato1.Add("con", Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of Object))(CStr(Riga.Item("controlli"))))
                StatiDocumento.Add(NuovoStato1)
            Next
        End If
    End Sub


End Class
