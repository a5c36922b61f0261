' Edits the list of value distributors for one parent table. Each grid row holds a description and
' a JSON settings string. Setting NomeTabellaPadre first builds the grid's DataTable and columns,
' and Ripartitori then appends existing entries to that table. Clicking a row's link cell opens a
' parameter dialog that reads the row's JSON under short keys and writes it back. The OK button
' checks that every row has a description before it sets RipartitoriCorretti and closes, so the
' caller reads that flag and the table once the form has closed.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraVerticalGrid.Rows
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Friend Class FRipartitori
#Region "Variabili"

#End Region

#Region "Eventi"
    ''' <summary>
    ''' Stays False unless the OK check passes, so any other way of closing the form reads as
    ''' cancelled.
    ''' </summary>
    Public RipartitoriCorretti As Boolean = False


#End Region

#Region "Proprieta"
    ''' <summary>
    ''' Hides the up/down and table buttons, shows the settings and help buttons, and turns off
    ''' focused cell and row highlighting; skin, colours and captions come from the shared MMain
    ''' settings.
    ''' </summary>
    Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        CTabella1.VisualizzaBottoniSettaggi = True
        CTabella1.VisualizzaBottoneTabella = False
        CTabella1.VisualizzaBottoneGuida = True
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedCell = False
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedRow = False
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Su) = False
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Giu) = False
        Me.LookAndFeel.SkinName = MMain.SkinFinestra
        Me.BackColor = MMain.NT.ColoreSfondo
        Me.TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo
        Me.TableLayoutPanel2.BackColor = MMain.NT.ColoreSfondo
        CTabella1.Sfondo = MMain.NT.ColoreSfondo
        Text = MMain.NT.TR("VALUEDISTRIBUTOR")
        SimpleButton4.Text = MMain.NT.TR("OK")

    End Sub

    Dim _NomeTabellaPadre As String = ""
    ''' <summary>
    ''' Setting this creates a new table with descrizione, imposta and timposta, adds grid columns
    ''' for the description and the settings link, and installs the table. It must be set before
    ''' Ripartitori, which appends to CTabella1.TabellaDati.
    ''' </summary>
    Property NomeTabellaPadre As String
        Get
            Return _NomeTabellaPadre
        End Get
        Set(value As String)
            _NomeTabellaPadre = value
            Dim NuovaTab As New DataTable
            ' The CTabellaDB returned here is not kept; impostaripartitore builds its own when it
            ' needs the parent table's fields.
            MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, _NomeTabellaPadre)
            CTabella1.VistaGriglia.ColumnPanelRowHeight = 60
            CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False

            Dim NuovaColonna As New DataColumn
            NuovaColonna.ColumnName = "descrizione"
            NuovaColonna.DataType = Type.GetType("System.String")
            NuovaTab.Columns.Add(NuovaColonna)

            Dim ColGrid As GridColumn = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("descrizione", "XXCX", CDati.TipoCampo.Testo), True, MMain.Errore, True)
            ' If the description column cannot be made, the error is shown and neither the link
            ' column nor the table is installed.
            If IsNothing(ColGrid) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Property
            End If
            ColGrid.Width = 170
            ColGrid.AppearanceCell.BackColor = Color.MintCream
            ColGrid.AppearanceHeader.Options.UseTextOptions = True
            ColGrid.AppearanceHeader.TextOptions.VAlignment = VertAlignment.Center
            ColGrid.AppearanceHeader.TextOptions.WordWrap = WordWrap.Wrap

            ColGrid.Caption = MMain.NT.TR("ALLOCDESC")

            NuovaColonna = New DataColumn
            ' imposta holds the settings JSON as text and gets no grid column; timposta only
            ' carries the translated link caption.
            NuovaColonna.ColumnName = "imposta"
            NuovaColonna.DataType = Type.GetType("System.String")
            NuovaTab.Columns.Add(NuovaColonna)

            NuovaColonna = New DataColumn
            NuovaColonna.ColumnName = "timposta"
            NuovaColonna.DataType = Type.GetType("System.String")
            NuovaTab.Columns.Add(NuovaColonna)

            Dim FC As New GridColumn
            FC.FieldName = "timposta"
            FC.Caption = MMain.NT.TR("IMPOST")
            FC.AppearanceHeader.Options.UseTextOptions = True
            FC.AppearanceHeader.TextOptions.WordWrap = WordWrap.Wrap

            FC.AppearanceCell.Options.UseBackColor = True
            FC.AppearanceCell.BackColor = Color.LavenderBlush
            FC.Width = 100
            FC.OptionsColumn.FixedWidth = True
            ' Count is read before the Add, so the link column is placed after every column
            ' already present.
            FC.VisibleIndex = CTabella1.VistaGriglia.Columns.Count

            Dim E2 As New RepositoryItemHyperLinkEdit
            E2.TextEditStyle = TextEditStyles.HideTextEditor
            ' The handler sits on the shared repository item, so a click in any row's link cell
            ' runs impostaripartitore, which then works on the focused row.
            AddHandler E2.Click, AddressOf impostaripartitore
            FC.ColumnEdit = E2
            CTabella1.VistaGriglia.Columns.Add(FC)
            CTabella1.TabellaDati = NuovaTab
        End Set
    End Property

    ''' <summary>
    ''' A new row gets the link caption and an empty JSON object, so impostaripartitore can parse
    ''' imposta and opens with defaults because no key is found.
    ''' </summary>
    Private Sub CTabella1_RigaAggiunta(Tabella As CTabella, Riga As DataRow) Handles CTabella1.RigaAggiunta
        CTabella1.VistaGriglia.BeginDataUpdate()
        Riga("timposta") = MMain.NT.TR("IMPOST")
        Riga("imposta") = "{}"
        CTabella1.VistaGriglia.EndDataUpdate()

    End Sub

    ''' <summary>
    ''' Builds a dialog from the parent table's fields, fills it from the focused row's JSON, and
    ''' writes the JSON back only when the dialog is confirmed.
    ''' </summary>
    Private Sub impostaripartitore(sender As Object, e As EventArgs)
        Dim R As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If IsNothing(R) Then Return
        ' imposta must already hold JSON object text, which RigaAggiunta or Ripartitori put there.
        Dim O As JObject = JsonConvert.DeserializeObject(Of JObject)(R("imposta"))
        Using sv As New FSceltaSuVGriglia
        sv.Text = MMain.NT.TR("PARAMVALUEDISTRIBUTOR")
        sv.AggiungiRiga(MMain.NT.TR("ACTIVE"), "ATTIVA", FSceltaSuVGriglia.TipoRiga.Check, Nothing)
        sv.AggiungiRigaCategoria(MMain.NT.TR("FIELDTOUSEDISTRIBUTOR"), "TT")
        Dim Art As New EditorRow
        Art.Properties.Caption = MMain.NT.TR("FIELDDISTRIBUTOR")

        Art.Height = 25
        ' The tag carries CAMPORIP, the name under which this row's value is read and set through
        ' sv.Valore below.
        Art.Tag = New Object() {"CAMPORIP"}
        Dim Repl As New RepositoryItemComboBox
        Repl.TextEditStyle = TextEditStyles.HideTextEditor
        Dim TSOR As CDati.CTabellaDB
        TSOR = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, _NomeTabellaPadre)
        ' Only fields of type RipartitoreValore are offered, each wrapped in brackets, so a field
        ' Quota appears as [Quota].
        For Each Camp As String In TSOR.ListaCampi
            If TSOR.Campi(Camp).TipoCampo = CDati.TipoCampo.RipartitoreValore Then
                Repl.Items.Add("[" & Camp & "]")
            End If
        Next

        Art.Properties.RowEdit = Repl
        Art.Properties.Value = ""
        sv.VGridControl2.Rows.Add(Art)

        Dim ArtD As New EditorRow
        ArtD.Properties.Caption = MMain.NT.TR("FIELDDATE")

        ArtD.Height = 25
        ArtD.Tag = New Object() {"CAMPODATAP"}
        Dim ReplD As New RepositoryItemComboBox
        ReplD.TextEditStyle = TextEditStyles.HideTextEditor
        Dim TSORD As CDati.CTabellaDB
        ' A second lookup of the same table; its field list also feeds the value and confirm lists
        ' below.
        TSORD = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, _NomeTabellaPadre)
        For Each Camp As String In TSORD.ListaCampi
            If TSORD.Campi(Camp).TipoCampo = CDati.TipoCampo.Data Then
                ReplD.Items.Add("[" & Camp & "]")
            End If
        Next

        ArtD.Properties.RowEdit = ReplD
        ArtD.Properties.Value = ""
        sv.VGridControl2.Rows.Add(ArtD)

        Dim ArtV As New EditorRow
        ArtV.Properties.Caption = MMain.NT.TR("FIELDVALUE")

        ArtV.Height = 25
        ArtV.Tag = New Object() {"CAMPOVALOREP"}
        Dim ReplV As New RepositoryItemComboBox
        ReplV.TextEditStyle = TextEditStyles.HideTextEditor
        For Each Camp As String In TSORD.ListaCampi
            ' The value list accepts both decimal and currency fields.
            If TSORD.Campi(Camp).TipoCampo = CDati.TipoCampo.NumeroVirgola Or TSORD.Campi(Camp).TipoCampo = CDati.TipoCampo.Valuta Then
                ReplV.Items.Add("[" & Camp & "]")
            End If
        Next
        ArtV.Properties.RowEdit = ReplV
        ArtV.Properties.Value = ""
        sv.VGridControl2.Rows.Add(ArtV)


        Dim ArtP As New EditorRow
        ArtP.Properties.Caption = MMain.NT.TR("FIELDCONFIRM")

        ArtP.Height = 25
        ArtP.Tag = New Object() {"PAGATOP"}
        Dim ReplP As New RepositoryItemComboBox
        ReplP.TextEditStyle = TextEditStyles.HideTextEditor

        For Each Camp As String In TSORD.ListaCampi
            If TSORD.Campi(Camp).TipoCampo = CDati.TipoCampo.Check Then
                ReplP.Items.Add("[" & Camp & "]")
            End If
        Next
        ArtP.Properties.RowEdit = ReplP
        ArtP.Properties.Value = ""
        sv.VGridControl2.Rows.Add(ArtP)

        sv.AggiungiRigaCategoria(MMain.NT.TR("TABLEWHERESAVEDATA"), "TT")
        ' The target field rows and both match editors receive the TABELLA editor, so their
        ' choices depend on the target table picked there.
        sv.AggiungiRiga(MMain.NT.TR("TABLE"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
        sv.AggiungiRiga(MMain.NT.TR("FIELDDATE"), "CAMPODATA", FSceltaSuVGriglia.TipoRiga.CampiData, sv.RigaEditor("TABELLA"))
        sv.AggiungiRiga(MMain.NT.TR("FIELDVALUE"), "CAMPOVALORE", FSceltaSuVGriglia.TipoRiga.CampiNumero, sv.RigaEditor("TABELLA"))
        sv.AggiungiRiga(MMain.NT.TR("FLIPVALUE"), "RIBALTA", FSceltaSuVGriglia.TipoRiga.Check, Nothing)
        sv.AggiungiRiga(MMain.NT.TR("FIELDCONFIRM"), "PAGATO", FSceltaSuVGriglia.TipoRiga.CampiCheck, sv.RigaEditor("TABELLA"))
        sv.AggiungiAbbinamenti(MMain.NT.TR("MATCH"), _NomeTabellaPadre, sv.RigaEditor("TABELLA"), "ABBINAMENTO")
        sv.AggiungiAbbinamentiValore(MMain.NT.TR("MATCHVALUE"), _NomeTabellaPadre, sv.RigaEditor("TABELLA"), "ABBINAMENTOV")
        ' Each key found fills its row: A, CRIP, CDP, CVP, PAP, TAA, CDA, CVA, PAA, ABBI, ABBIV
        ' and RIB map to the rows written out below; a missing key leaves that row at its default.
        If O.TryGetValue("A", Nothing) Then sv.Valore("ATTIVA") = CInt(O.Item("A"))
        If O.TryGetValue("CRIP", Nothing) Then sv.Valore("CAMPORIP") = O.Item("CRIP").ToString
        If O.TryGetValue("CDP", Nothing) Then sv.Valore("CAMPODATAP") = O.Item("CDP").ToString
        If O.TryGetValue("CVP", Nothing) Then sv.Valore("CAMPOVALOREP") = O.Item("CVP").ToString
        If O.TryGetValue("PAP", Nothing) Then sv.Valore("PAGATOP") = O.Item("PAP").ToString
        If O.TryGetValue("TAA", Nothing) Then sv.Valore("TABELLA") = O.Item("TAA").ToString
        If O.TryGetValue("CDA", Nothing) Then sv.Valore("CAMPODATA") = O.Item("CDA").ToString
        If O.TryGetValue("CVA", Nothing) Then sv.Valore("CAMPOVALORE") = O.Item("CVA").ToString
        If O.TryGetValue("PAA", Nothing) Then sv.Valore("PAGATO") = O.Item("PAA").ToString
        If O.TryGetValue("ABBI", Nothing) Then sv("ABBINAMENTO") = O.Item("ABBI").ToString
        If O.TryGetValue("ABBIV", Nothing) Then sv("ABBINAMENTOV") = O.Item("ABBIV").ToString
        If O.TryGetValue("RIB", Nothing) Then sv.Valore("RIBALTA") = CInt(O.Item("RIB"))
        sv.Height = 400
        sv.ShowDialog()
        ' Closing with X returns before anything is written, so imposta keeps its old text.
        If sv.ChiusoConX Then Return
        ' Emptied first because JObject.Add throws on an existing property; this also drops any
        ' key not listed below.
        O.RemoveAll()
        O.Add("A", CInt(sv.Valore("ATTIVA")))
        O.Add("RIB", CInt(sv.Valore("RIBALTA")))
        O.Add("CDP", sv.Valore("CAMPODATAP").ToString)
        O.Add("CRIP", sv.Valore("CAMPORIP").ToString)
        O.Add("CVP", sv.Valore("CAMPOVALOREP").ToString)
        O.Add("PAP", sv.Valore("PAGATOP").ToString)
        O.Add("TAA", sv.Valore("TABELLA").ToString)
        O.Add("CDA", sv.Valore("CAMPODATA").ToString)
        O.Add("CVA", sv.Valore("CAMPOVALORE").ToString)
        O.Add("PAA", sv.Valore("PAGATO").ToString)
        ' The match editors return JSON array text, stored here as nested arrays; on reopening,
        ' ToString turns them back into text for the editors.
        O.Add("ABBI", JsonConvert.DeserializeObject(Of JArray)(sv("ABBINAMENTO")))
        O.Add("ABBIV", JsonConvert.DeserializeObject(Of JArray)(sv("ABBINAMENTOV")))
        R("imposta") = O.ToString
        End Using


    End Sub
    ''' <summary>
    ''' Appends one row per object, mapping DES to descrizione and DAT to imposta, and numbers ind
    ''' from 0 in array order. gguid, ind, NN and CC are not created by NomeTabellaPadre, so they
    ''' must exist on the table CTabella1 returns. A Nothing value adds no rows.
    ''' </summary>
    WriteOnly Property Ripartitori As JArray
        Set(value As JArray)

            Dim TT As DataTable = CTabella1.TabellaDati
            If IsNothing(value) = False Then
                Dim Ind As Integer = 0
                For Each Ogg As JObject In value
                    Dim R As DataRow = TT.NewRow
                    R("gguid") = Guid.NewGuid.ToString
                    R("ind") = Ind
                    R("NN") = False
                    R("CC") = 0
                    R("descrizione") = Ogg.Item("DES").ToString
                    ' If DAT is an object, ToString gives its JSON text, which impostaripartitore
                    ' later parses back into a JObject.
                    R("imposta") = Ogg.Item("DAT").ToString
                    R("timposta") = MMain.NT.TR("IMPOST")
                    TT.Rows.Add(R)
                    Ind += 1
                Next
            End If
            CTabella1.TabellaDati = TT
        End Set
    End Property

#End Region

#Region "Funzioni"

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        ' Commits a cell still being edited, so a description just typed is in the DataTable
        ' before the check.
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()
        For Each Riga As DataRow In CTabella1.TabellaDati.Rows
            ' The first row with a null or empty description shows a message and leaves the form
            ' open with RipartitoriCorretti still False.
            If IsDBNull(Riga("descrizione")) OrElse Riga("descrizione") = "" Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("NODESCRIP"))
                Exit Sub
            End If
        Next
        RipartitoriCorretti = True

        Me.Close()
    End Sub
#End Region


    Private Sub CTabella1_PremutoGuida(sender As Object) Handles CTabella1.PremutoGuida
        ' The help button opens the tallocator link; a False result shows the message held in
        ' MMain.Errore.
        If MMain.NT.LinkRedirect("tallocator", MMain.Errore) = False Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
    End Sub
End Class
