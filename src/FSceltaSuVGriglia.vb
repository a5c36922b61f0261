Imports Zenrerex.CDati
Imports DevExpress.XtraVerticalGrid.Rows
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraVerticalGrid

Friend Class FSceltaSuVGriglia
    Public Sistema As CSistema = Nothing
    Public ValoriControllati As Boolean = True
    Public ChiusoConX As Boolean = True
    Public Periodi As New Dictionary(Of String, Object()) 'periodo specificato con un nome per esempio: odierno, mensile, annuale etc
    Public Abbinamenti As New Newtonsoft.Json.Linq.JArray
    Public NomeTabella As String = ""
    Public UsaInvio As Boolean = False

    Public Delegate Sub BottoneTestoEventHandler(ByVal FormGriglia As FSceltaSuVGriglia)
    Public Event BottoneTesto As BottoneTestoEventHandler

    Public Delegate Sub BottoneTesto2EventHandler(ByVal FormGriglia As FSceltaSuVGriglia)
    Public Event BottoneTesto2 As BottoneTesto2EventHandler

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        LookAndFeel.SkinName = SkinFinestra

        Periodi = MMain.DB.ElencoPeriodi
        Me.BackColor = MMain.NT.ColoreSfondo
        TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo
        SimpleButton4.Text = MMain.NT.TR("OK")


        VGridControl2.Appearance.FocusedCell.Options.UseBackColor = True
        VGridControl2.Appearance.FocusedCell.BackColor = MMain.NT.ColoreFocusCampo
    End Sub

    Sub AggiungiRigaCategoria(ByVal Etichetta As String, Verbo As String)
        Dim riga As CategoryRow = New CategoryRow()
        riga.Properties.Caption = Etichetta
        riga.Height = 25
        riga.Tag = New Object() {Verbo, Nothing, ""}
        VGridControl2.Rows.Add(riga)
    End Sub

    Private NomeTabellaPadreAbbinamenti As String = ""
    Private NomeTabellaPadreAbbinamentiValori As String = ""
    Private RigaAbbinamento As DevExpress.XtraVerticalGrid.Rows.EditorRow = Nothing

    Default Property Abbinamento(ByVal Verbo As String) As String
        Get
            For Each o In VGridControl2.Rows
                If TypeOf o Is DevExpress.XtraVerticalGrid.Rows.EditorRow Then
                    Dim riga As DevExpress.XtraVerticalGrid.Rows.EditorRow = o
                    If riga.Tag(0) = Verbo Then
                        Return riga.Tag(1)
                    End If
                End If
            Next
            Return "[]"
        End Get
        Set(ByVal value As String)
            For Each o In VGridControl2.Rows
                If TypeOf o Is DevExpress.XtraVerticalGrid.Rows.EditorRow Then
                    Dim riga As DevExpress.XtraVerticalGrid.Rows.EditorRow = o
                    If riga.Tag(0) = Verbo Then
                        riga.Tag(1) = value
                    End If
                End If
            Next
        End Set
    End Property

    Public ReadOnly Property RigaValore(ByVal Verbo As String) As DevExpress.XtraVerticalGrid.Rows.EditorRow
        Get
            For Each o In VGridControl2.Rows
                If TypeOf o Is DevExpress.XtraVerticalGrid.Rows.EditorRow Then
                    Dim riga As DevExpress.XtraVerticalGrid.Rows.EditorRow = o
                    If riga.Tag(0) = Verbo Then
                        Return riga
                    End If
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public Property Valore(ByVal Verbo As String) As Object
        Get
            For Each o In VGridControl2.Rows
                If TypeOf o Is DevExpress.XtraVerticalGrid.Rows.EditorRow Then
                    Dim riga As DevExpress.XtraVerticalGrid.Rows.EditorRow = o
                    If riga.Tag(0) = Verbo Then
                        If riga.Tag(0) = "PERIODO" Then         'su questa riga ho il periodo, allora restituisco il valore del periodo (array di valori, pareye)
                            Return Periodi.Item(riga.Properties.Value)(0)
                        Else
                            Return riga.Properties.Value
                        End If
                    End If
                End If
            Next
            Return ""
        End Get

        Set(ByVal value As Object)
            Dim valoretrovato As Boolean = False
            For Each o In VGridControl2.Rows
                If TypeOf o Is DevExpress.XtraVerticalGrid.Rows.EditorRow Then
                    Dim riga As DevExpress.XtraVerticalGrid.Rows.EditorRow = o
                    If riga.Tag(0) = Verbo Then
                        If riga.Tag(0) = "PERIODO" Then
                            'devo fare una ricerca all'interno dei periodi
                            Dim llp As New List(Of String)(Periodi.Keys)
                            For Each pr As String In llp
                                If Periodi.Item(pr)(0) = value Then
                                    'ho trovato
                                    riga.Properties.Value = pr
                                    valoretrovato = True
                                    Exit For
                                End If
                            Next
                        Else
                            riga.Properties.Value = value
                            valoretrovato = True
                        End If
                    End If
                End If
            Next
            If valoretrovato = False Then
                MMain.LUA.GestoreOutput.print("** THE PROPERTY " & Verbo & " DOES NOT EXIST")
            End If
        End Set
    End Property

    Sub BottoneAbbinamento(sender As Object, e As ButtonPressedEventArgs)
        Dim b As ButtonEdit = sender
        'devo presentare l'editor degli abbinamenti che,
        'a questa altezza dello sviluppo del programma, permette solo gli abbinamenti semplici ad una tabella esistente
        'quindi mi serve conoscere l'Sfonview associato alla textbox su cui devaca l'abbinamento

        'vedo se il nome della tabella è avvalorato o meno atrtraverso il primo valore (SO_EASYCLAUSE - NOMETABELLA - CONDIZIONE) del valore della griglia in cui è l'evento

        Dim nometabella As String = ""
        If Not IsNothing(VGridControl2.FocusedRow.Tag(1)) Then
            nometabella = DirectCast(VGridControl2.FocusedRow.Tag(1), EditorRow).Properties.Value      'nell'elemento 1 del tag della riga focallizzata ho la cella che contiene il nome della tabella su cui fare l'editor degli abbinamenti
        Else
            nometabella = NomeTabella
        End If

        If nometabella = "" Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTTABLEFORFIELDTEXT"))   'seleziona una tabella per un campo testo (too long description 5)
            Exit Sub
        End If
        VGridControl2.CloseEditor()
        VGridControl2.PostEditor()

        'adesso ho il nome della tabella figlia, un tipo di abbinamento semplice che prevede solo o verbo/sostantivo o sostantivo
        Dim R As EditorRow = VGridControl2.FocusedRow
        Dim F As New FEditorAbbinamento
        F.Text = ""
        F.Label1.Text = R.Properties.Caption
        F.Testo.Text = R.Properties.Value
        F.PerEspressioni = False
        F.SoloTabella = True
        F.NomeTabella = nometabella
        F.ShowDialog()
        If F.AbbinamentoCorretto Then
            'devo inserire l'abbinamento
            VGridControl2.BeginDataUpdate()
            R.Properties.Value = F.Testo.Text
            VGridControl2.EndDataUpdate()

        End If
    End Sub

    Sub BottoneBottone(sender As Object, e As ButtonPressedEventArgs)
        RaiseEvent BottoneTesto(Me)
    End Sub
    Sub BottoneBottone2(sender As Object, e As ButtonPressedEventArgs)
        RaiseEvent BottoneTesto2(Me)
    End Sub


    Sub BottoneFileTesto(sender As Object, e As ButtonPressedEventArgs)
        Dim b As ButtonEdit = sender
        Dim FD As New OpenFileDialog
        Dim finestramessaggi As DialogResult
        FD.Filter = MMain.NT.TR("TEXTFILELOAD")
        FD.Title = MMain.NT.TR("SELECTTEXTOFLOAD")
        FD.FileName = ""
        finestramessaggi = FD.ShowDialog
        If FD.FileName <> "" Then
            If finestramessaggi = DialogResult.OK Then
                Me.VGridControl2.FocusedRow.Properties.Value = FD.FileName
                VGridControl2.Refresh()
            End If
        End If
    End Sub

    Sub BottoneCampiTesto(sender As Object, e As ButtonPressedEventArgs)
        Dim b As ButtonEdit = sender
        Dim RigaCampoTabella As DevExpress.XtraVerticalGrid.Rows.EditorRow = VGridControl2.FocusedRow.Tag(1)
        If RigaCampoTabella.Properties.Value = "" Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTTABLEFORFIELDTEXT"))   'seleziona una tabella per un campo testo (too long description 5)
            Exit Sub
        End If
        Dim tb As CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, RigaCampoTabella.Properties.Value)
        If IsNothing(tb) Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("IMPOSREADDATATABLE") & " " & RigaCampoTabella.Properties.Value) 'non è possibile leggere i dati per la tabella principale
            Exit Sub
        End If
        Dim li As New List(Of CDati.CCampo)
        li.Add(New CCampo)
        For Each n In tb.ListaCampi
            Select Case tb.Campi(n).TipoCampo
                Case TipoCampo.Pulsante
                    li.Add(tb.Campi.Item(n))
                Case TipoCampo.Testo, TipoCampo.Nota, TipoCampo.Immagine, TipoCampo.Separatore, TipoCampo.Elenco, TipoCampo.Email, TipoCampo.ContatoreGlobale, TipoCampo.SottoTabella, TipoCampo.StatoDocumento, TipoCampo.Albero, TipoCampo.PosizioneGeografica, TipoCampo.Link, TipoCampo.Telefono, TipoCampo.ElencoStati, TipoCampo.File, TipoCampo.RipartitoreValore, TipoCampo.Firma, TipoCampo.Html
                    li.Add(tb.Campi.Item(n))
            End Select
        Next
        Dim cmp As String = NT.SceltaCampo(RigaCampoTabella.Properties.Value, li)
        If Mid$(cmp, 1, 1) <> "[" And cmp <> "" Then
            cmp = "[" & cmp & "]"
        End If
        Me.VGridControl2.FocusedRow.Properties.Value = cmp
        VGridControl2.Refresh()
    End Sub

    Sub BottoneCampiTotali(sender As Object, e As ButtonPressedEventArgs)
        Dim b As ButtonEdit = sender
        Dim RigaCampoTabella As DevExpress.XtraVerticalGrid.Rows.EditorRow = VGridControl2.FocusedRow.Tag(1)
        If RigaCampoTabella.Properties.Value = "" Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTTABLE"))   'seleziona una tabella per un campo totale testo
            Exit Sub
        End If
        Dim tb As CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, RigaCampoTabella.Properties.Value)
        If IsNothing(tb) Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("IMPOSREADDATATABLE") & " " & RigaCampoTabella.Properties.Value) 'non è possibile leggere i dati per la tabella principale
            Exit Sub
        End If
        Dim li As New List(Of CDati.CCampo)
        'aggiungo una voce nessuna per togliere il totale
        li.Add(New CCampo(TipoCampo.Nessuno, "", "", 100))
        For Each n In tb.ListaCampi
            li.Add(tb.Campi.Item(n))
        Next
        Dim cmp As String = NT.SceltaCampo(RigaCampoTabella.Properties.Value, li)
        If Mid$(cmp, 1, 1) <> "[" And cmp <> "" Then
            cmp = "[" & cmp & "]"
        End If
        Me.VGridControl2.FocusedRow.Properties.Value = cmp
        VGridControl2.Refresh()
    End Sub
    Sub BottoneDescrizioneAI(sender As Object, e As ButtonPressedEventArgs)
        If e.Button.Kind <> ButtonPredefines.Glyph Then
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            VGridControl2.FocusedRow.Properties.Value = MMain.DB.CreaDescrizioneAI(NT.Sistema, False)
        End If
    End Sub

    Sub BottoneCampiNumero(sender As Object, e As ButtonPressedEventArgs)
        Dim b As ButtonEdit = sender
        Dim RigaCampoTabella As DevExpress.XtraVerticalGrid.Rows.EditorRow = VGridControl2.FocusedRow.Tag(1)
        If RigaCampoTabella.Properties.Value = "" Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTTABLEFORFIELDNUMBER"))   'seleziona una tabella per un campo numero
            Exit Sub
        End If
        Dim tb As CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, RigaCampoTabella.Properties.Value)
        If IsNothing(tb) Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("IMPOSREADDATATABLE") & " " & RigaCampoTabella.Properties.Value) 'non è possibile leggere i dati per la tabella principale
            Exit Sub
        End If
        Dim li As New List(Of CDati.CCampo)
        'aggiungo una voce nessuna per togliere il totale
        li.Add(New CCampo(TipoCampo.Nessuno, "", "", 100))
        For Each n In tb.ListaCampi
            'devo cercare i numeri e nient'altro
            If tb.Campi(n).TipoCampo = TipoCampo.NumeroIntero Or tb.Campi(n).TipoCampo = TipoCampo.NumeroInteroBIG Or tb.Campi(n).TipoCampo = TipoCampo.NumeroVirgola Or tb.Campi(n).TipoCampo = TipoCampo.Percentuale Or tb.Campi(n).TipoCampo = TipoCampo.Valuta Then
                li.Add(tb.Campi.Item(n))
            End If
        Next
        Dim cmp As String = NT.SceltaCampo(RigaCampoTabella.Properties.Value, li)
        If Mid$(cmp, 1, 1) <> "[" And cmp <> "" Then
            cmp = "[" & cmp & "]"
        End If
        Me.VGridControl2.FocusedRow.Properties.Value = cmp
        VGridControl2.Refresh()
    End Sub

    Sub BottoneCampiCheck(ByVal sender As Object, ByVal e As ButtonPressedEventArgs)
        Dim b As ButtonEdit = sender
        Dim RigaCampoTabella As DevExpress.XtraVerticalGrid.Rows.EditorRow = VGridControl2.FocusedRow.Tag(1)
        If RigaCampoTabella.Properties.Value = "" Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTTABLEFORFIELDCHECK"))   'seleziona una tabella per un campo check
            Exit Sub
        End If
        Dim tb As CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, RigaCampoTabella.Properties.Value)
        If IsNothing(tb) Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("IMPOSREADDATATABLE") & " " & RigaCampoTabella.Properties.Value) 'non è possibile leggere i dati per la tabella principale
            Exit Sub
        End If
        Dim li As New List(Of CDati.CCampo)
        For Each n In tb.ListaCampi
            If tb.Campi(n).TipoCampo = TipoCampo.Check Then
                li.Add(tb.Campi.Item(n))
            End If
        Next
        Dim cmp As String = NT.SceltaCampo(RigaCampoTabella.Properties.Value, li)
        If Mid$(cmp, 1, 1) <> "[" And cmp <> "" Then
            cmp = "[" & cmp & "]"
        End If
        Me.VGridControl2.FocusedRow.Properties.Value = cmp
        VGridControl2.Refresh()
    End Sub

    Sub BottoneCampiImmagini(sender As Object, e As ButtonPressedEventArgs)
        Dim b As ButtonEdit = sender
        Dim RigaCampoTabella As DevExpress.XtraVerticalGrid.Rows.EditorRow = VGridControl2.FocusedRow.Tag(1)
        If RigaCampoTabella.Properties.Value = "" Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTTABLEFORFIELDDATE"))   'seleziona una tabella per un campo data
            Exit Sub
        End If
        Dim tb As CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, RigaCampoTabella.Properties.Value)
        If IsNothing(tb) Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("IMPOSREADDATATABLE") & " " & RigaCampoTabella.Properties.Value) 'non è possibile leggere i dati per la tabella principale
            Exit Sub
        End If
        Dim li As New List(Of CDati.CCampo)
        'aggiungo una voce nessuna per togliere il totale
        li.Add(New CCampo(TipoCampo.Nessuno, "", "", 100))
        For Each n In tb.ListaCampi
            'devo cercare i campi immagine
            If tb.Campi(n).TipoCampo = TipoCampo.Immagine Then
                li.Add(tb.Campi.Item(n))
            End If
        Next
        Dim cmp As String = NT.SceltaCampo(RigaCampoTabella.Properties.Value, li)
        If Mid$(cmp, 1, 1) <> "[" And cmp <> "" Then
            cmp = "[" & cmp & "]"
        End If
        Me.VGridControl2.FocusedRow.Properties.Value = cmp
        VGridControl2.Refresh()
    End Sub

    Sub BottoneCampiData(sender As Object, e As ButtonPressedEventArgs)
        Dim b As ButtonEdit = sender
        Dim RigaCampoTabella As DevExpress.XtraVerticalGrid.Rows.EditorRow = VGridControl2.FocusedRow.Tag(1)
        If RigaCampoTabella.Properties.Value = "" Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTTABLEFORFIELDDATE"))   'seleziona una tabella per un campo data
            Exit Sub
        End If
        Dim tb As CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, RigaCampoTabella.Properties.Value)
        If IsNothing(tb) Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("IMPOSREADDATATABLE") & " " & RigaCampoTabella.Properties.Value) 'non è possibile leggere i dati per la tabella principale
            Exit Sub
        End If
        Dim li As New List(Of CDati.CCampo)
        'aggiungo una voce nessuna per togliere il totale
        li.Add(New CCampo(TipoCampo.Nessuno, "", "", 100))
        For Each n In tb.ListaCampi
            'devo cercare i date e nient'altro
            If tb.Campi(n).TipoCampo = TipoCampo.Data Then
                li.Add(tb.Campi.Item(n))
            End If
        Next
        Dim cmp As String = NT.SceltaCampo(RigaCampoTabella.Properties.Value, li)
        If Mid$(cmp, 1, 1) <> "[" And cmp <> "" Then
            cmp = "[" & cmp & "]"
        End If
        Me.VGridControl2.FocusedRow.Properties.Value = cmp
        VGridControl2.Refresh()
    End Sub

    Sub BottoneCampiSottoTabella(sender As Object, e As ButtonPressedEventArgs)
        Dim b As ButtonEdit = sender
        Dim RigaCampoTabella As DevExpress.XtraVerticalGrid.Rows.EditorRow = VGridControl2.FocusedRow.Tag(1)
        If RigaCampoTabella.Properties.Value = "" Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTTABLEFORFIELDDATE"))   'seleziona una tabella per un campo data
            Exit Sub
        End If
        Dim tb As CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, RigaCampoTabella.Properties.Value)
        If IsNothing(tb) Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("IMPOSREADDATATABLE") & " " & RigaCampoTabella.Properties.Value) 'non è possibile leggere i dati per la tabella principale
            Exit Sub
        End If
        Dim li As New List(Of CDati.CCampo)
        'aggiungo una voce nessuna per togliere il totale
        li.Add(New CCampo(TipoCampo.Nessuno, "", "", 100))
        For Each n In tb.ListaCampi
            'devo cercare le sottotabelle e nient'altro
            If tb.Campi(n).TipoCampo = TipoCampo.SottoTabella Then
                li.Add(tb.Campi.Item(n))
            End If
        Next
        Dim cmp As String = NT.SceltaCampo(RigaCampoTabella.Properties.Value, li)
        If Mid$(cmp, 1, 1) <> "[" And cmp <> "" Then
            cmp = "[" & cmp & "]"
        End If
        Me.VGridControl2.FocusedRow.Properties.Value = cmp
        VGridControl2.Refresh()
    End Sub
    Function RigaEditor(ByVal Verbo As String) As DevExpress.XtraVerticalGrid.Rows.EditorRow
        For Each o In VGridControl2.Rows
            If TypeOf o Is DevExpress.XtraVerticalGrid.Rows.EditorRow Then
                Dim riga As DevExpress.XtraVerticalGrid.Rows.EditorRow = o
                If riga.Tag(0) = Verbo Then
                    Return riga
                End If
            End If
        Next
        Return Nothing
    End Function
    'funzione dedicata da abbinare a quando il focus si trova sulla cella che contiene il campo della tabella
    Sub AggiungiAbbinamentiValore(ByVal Etichetta As String, ByVal tablenamePadre As String, RigaPadre As EditorRow, Verbo As String)
        'nomecampo di questo tipo di abbinamento non serve a nulla
        RigaAbbinamento = RigaPadre
        Dim riga As EditorRow = New EditorRow()
        riga.Properties.Caption = Etichetta
        riga.Height = 25
        Dim button As New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit

        AddHandler button.Click, AddressOf PremoAbbinamentiValore

        riga.Properties.RowEdit = button
        riga.Tag = New Object() {Verbo, "[]"}      'questa cella contiene gli abbinamenti se ce ne sono
        riga.Properties.Value = MMain.NT.TR("IMPOST")
        VGridControl2.Rows.Add(riga)

        NomeTabellaPadreAbbinamentiValori = tablenamePadre


    End Sub

    Private Sub PremoAbbinamentiValore(sender As Object, e As EventArgs)
        'faccio vedere i valori ed uno vale 1
        If RigaAbbinamento.Properties.Value = "" Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTTABLEFORMATCHS"))   'seleziona una tabella per un abbinamento
            Exit Sub
        End If
        'devo sapere quale tabella figlia 
        Dim ifs As New FSceltaSuTabella
        ifs.Text = MMain.NT.TR("") & " " & NomeTabellaPadreAbbinamenti & " " & MMain.NT.TR("TO") & " " & RigaAbbinamento.Properties.Value
        ifs.Width = 400

        Dim dt As New DataTable
        Dim dc As New DataColumn
        dc.ColumnName = "campopadre"
        dc.DataType = Type.GetType("System.String")
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "campofiglio"
        dc.DataType = Type.GetType("System.String")
        dt.Columns.Add(dc)
        Dim col As DevExpress.XtraGrid.Columns.GridColumn = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, ifs.CTabella1.VistaGriglia, ifs.CTabella1, New CDati.CCampo("campofiglio", RigaAbbinamento.Properties.Value, TipoCampo.ElencoCampiNumero), True, Errore, False)
        If IsNothing(col) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Exit Sub
        End If
        col.Caption = MMain.NT.TR("FIELDOF") & " " & RigaAbbinamento.Properties.Value

        col = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, ifs.CTabella1.VistaGriglia, ifs.CTabella1, New CDati.CCampo("campopadre", NomeTabellaPadreAbbinamentiValori, TipoCampo.ElencoCampiNumero), True, Errore, False)  'includi la tabella padre
        If IsNothing(col) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Exit Sub
        End If
        col.Caption = MMain.NT.TR("FIELDOF") & " " & NomeTabellaPadreAbbinamentiValori
        'ora aggiungo tutti i valori di abbinamento

        Dim lis As List(Of Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of Object))(VGridControl2.FocusedRow.Tag(1)) 'json di abbinamenti semplice
        For Each va In lis
            Dim ri As DataRow = dt.NewRow
            ri.Item("campopadre") = va("FROM").ToString
            ri.Item("campofiglio") = va("TO").ToString
            dt.Rows.Add(ri)
        Next
        ifs.CTabella1.TabellaDati = dt
        ifs.ShowDialog()
        If ifs.ChiusoConX = False Then
            Dim jj As New List(Of Object)
            Dim dtabbinamenti As DataTable = ifs.CTabella1.Griglia.DataSource
            For Each r As DataRow In dtabbinamenti.Rows
                If r.RowState <> DataRowState.Deleted Then
                    Dim li As New Dictionary(Of String, String)
                    li.Add("FROM", r.Item("campopadre"))
                    li.Add("TO", r.Item("campofiglio"))
                    jj.Add(li)
                End If
            Next
            VGridControl2.FocusedRow.Tag(1) = Newtonsoft.Json.JsonConvert.SerializeObject(jj)
        End If

    End Sub


    Sub AggiungiAbbinamenti(ByVal Etichetta As String, ByVal tablenamePadre As String, RigaPadre As EditorRow, Verbo As String)
        'il nomecampo è la riga padre alla quale fare gli abbinamenti, sistema vuota
        RigaAbbinamento = RigaPadre
        Dim riga As EditorRow = New EditorRow()
        riga.Properties.Caption = Etichetta
        riga.Height = 25
        Dim button As New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit

        AddHandler button.Click, AddressOf PremoAbbinamenti

        riga.Properties.RowEdit = button
        riga.Tag = New Object() {Verbo, "[]"}      'questa cella contiene gli abbinamenti se ce ne sono
        riga.Properties.Value = MMain.NT.TR("IMPOST")
        VGridControl2.Rows.Add(riga)

        NomeTabellaPadreAbbinamenti = tablenamePadre


    End Sub

    Private Sub PremoAbbinamenti(sender As Object, e As EventArgs)
        If RigaAbbinamento.Properties.Value = "" Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTTABLEFORMATCHS"))   'seleziona una tabella per un abbinamento
            Exit Sub
        End If
        'devo sapere quale tabella figlia 
        Dim fabb As New FAbbinamenti
        fabb.NomeTabellaPadre = RigaAbbinamento.Properties.Value
        'ora devo vedere il nome della tabella padre e_ quello che è stato scritto
        Dim olis As Object = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of Object))(VGridControl2.FocusedRow.Tag(1)) 'json di abbinamenti semplice
        Dim lista As New List(Of Object)
        For Each elem In olis
            Dim l As New Dictionary(Of String, String)
            l.Add("FROM", elem("FROM"))
            l.Add("TO", elem("TO"))
            lista.Add(l)
        Next
        fabb.Abbinamenti = lista

        fabb.NomeTabellaFiglio = NomeTabellaPadreAbbinamenti
        fabb.Text = MMain.NT.TR("") & " " & NomeTabellaPadreAbbinamenti & " " & MMain.NT.TR("TO") & " " & RigaAbbinamento.Properties.Value
        fabb.ShowDialog()
        If fabb.AbbinamentoCorretto Then
            'l'abbinamento ha prodotto i dati della griglia di fabb in formato json
            Dim js As New List(Of Object)
            Dim dt As DataTable = fabb.CTabella1.Griglia.DataSource
            For Each r As DataRow In dt.Rows
                If r.RowState <> DataRowState.Deleted Then
                    Dim di As New Dictionary(Of String, String)
                    di.Add("FROM", r.Item("valori"))
                    di.Add("TO", r.Item("nomecampo"))
                    js.Add(di)
                End If
            Next
            VGridControl2.FocusedRow.Tag(1) = Newtonsoft.Json.JsonConvert.SerializeObject(js)
        End If
    End Sub

    Function AggiungiTitolo(ByVal Etichetta As String) As CategoryRow
        Dim riga As CategoryRow = New CategoryRow()
        riga.Properties.Caption = Etichetta
        riga.Height = 25
        VGridControl2.Rows.Add(riga)
        Return riga
    End Function

    Enum TipoRiga
        Nessuno
        Testo
        Password
        CategorieUtenti
        ElencoTabelle
        CampiData
        CampiNumero
        Numero
        Periodi
        Colore
        Check
        CampiCheck
        CampiSottoTabella
        CampiTesto
        FunzioniSQL
        ElencoCampiData
        Abbinamento
        PercorsoFileTesto
        Data
        Elenco
        NumeroIntero
        NumeroInteroSegno
        TestoBottone
        CampiTotali
        CampiImmagini
        ListaAI
        DescrizioneAI
        Note
        TestoBottone2
    End Enum

    Private listacampi As New Dictionary(Of String, TipoRiga)

    'Impostazione delle varie tipologie di campi
    'elenco di valori
    Function TipoCampoRiga(ByVal Verbo As String) As TipoRiga
        If listacampi.ContainsKey(Verbo) Then
            Return listacampi.Item(Verbo)
        Else
            Return TipoRiga.Nessuno
        End If
    End Function


    Sub AggiungiRigaElenco(ByVal Etichetta As String, ByVal Verbo As String, ByVal Valori As List(Of String))
        Dim riga As New EditorRow()
        riga.Properties.Caption = Etichetta
        riga.Height = 25

        If Not listacampi.ContainsKey(Verbo) Then
            listacampi.Add(Verbo, TipoRiga.Elenco)
        End If

        Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
        el.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor     'non permette la modifica del testo, solo la scelta da parte del combo
        el.Tag = "##ELENCO##" 'elenco
        riga.Tag = New Object() {Verbo, Nothing, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore
        el.Items.Add("")
        For Each s In Valori
            el.Items.Add(s)
        Next
        riga.Properties.RowEdit = el
        VGridControl2.Rows.Add(riga)
    End Sub

    Function AggiungiRiga(ByVal Etichetta As String, ByVal Verbo As String, ByVal Tipo As TipoRiga, Optional ByVal RigaPadre As EditorRow = Nothing) As EditorRow
        Dim riga As New EditorRow()
        riga.Properties.Caption = Etichetta
        riga.Height = 25
        If Not listacampi.ContainsKey(Verbo) Then
            listacampi.Add(Verbo, Tipo)
        End If

        Select Case Tipo

            Case TipoRiga.Note
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
                riga.Properties.RowEdit = el
                riga.Properties.Value = ""
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore

            Case TipoRiga.DescrizioneAI
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemMemoExEdit
                el.Tag = "##descai##"
                el.ShowIcon = False

                Dim pl As New EditorButton
                pl.Kind = CType(7, ButtonPredefines)
                el.Buttons.Add(pl)
                AddHandler el.ButtonClick, AddressOf BottoneDescrizioneAI

                riga.Properties.RowEdit = el
                riga.Properties.Value = ""
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore

            Case TipoRiga.ListaAI
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                el.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor     'non permette la modifica del testo, solo la scelta da parte del combo
                el.Tag = "##MODELLOAI##" 'elenco valori AI
                riga.Properties.Value = ""
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore
                el.Items.Add("")
                el.Items.Add(MMain.ModelloAI_LANVEBEX)
                riga.Properties.RowEdit = el

            Case TipoRiga.Data
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
                el.Tag = "##DATA##"
                riga.Properties.RowEdit = el
                riga.Properties.Value = Now
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore

            Case TipoRiga.PercorsoFileTesto
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
                el.Tag = "##abbinamento##"
                AddHandler el.ButtonClick, AddressOf BottoneFileTesto
                riga.Properties.RowEdit = el
                riga.Properties.Value = ""
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore

            Case TipoRiga.Abbinamento
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
                el.Tag = "##abbinamento##"
                AddHandler el.ButtonClick, AddressOf BottoneAbbinamento
                riga.Properties.RowEdit = el
                riga.Properties.Value = ""
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore

            Case TipoRiga.CampiTotali
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
                el.Tag = "##campitotali##"
                el.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor     'non permette la modifica del testo, solo la scelta del pulsante
                AddHandler el.ButtonClick, AddressOf BottoneCampiTotali
                riga.Properties.RowEdit = el
                riga.Properties.Value = ""
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore

            Case TipoRiga.ElencoCampiData
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                el.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor     'non permette la modifica del testo, solo la scelta da parte dell'elenco dei campi data della tabella
                el.Tag = "##CAMPIDATA##"
                riga.Properties.Value = ""
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore

                'ricerca dei campi data della tabella
                el.Items.Add("")
                Dim dt As DataTable = NT.Sistema.Tabella("SELECT fieldname FROM so_fields WHERE fieldtype = 18 and eli=0 and tablename='" & Replace(NomeTabella, "'", "''") & "' ORDER BY fieldname")
                For Each r As DataRow In dt.Rows
                    el.Items.Add(r.Item("fieldname"))
                Next
                riga.Properties.RowEdit = el

            Case TipoRiga.FunzioniSQL
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                el.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor     'non permette la modifica del testo, solo la scelta da parte dell'elenco delle funzioni sql disponibili
                el.Tag = "##FUNZIONI##"

                el.Items.Add("SUM")
                el.Items.Add("MIN")
                el.Items.Add("MAX")
                el.Items.Add("AVG")
                el.Items.Add("COUNT")

                riga.Properties.RowEdit = el
                riga.Properties.Value = el.Items.Item(0)

                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore

            Case TipoRiga.Check
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
                el.Tag = "##check##"
                riga.Properties.RowEdit = el
                el.ValueChecked = 1
                el.ValueUnchecked = 0
                riga.Properties.Value = 0
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore
            Case TipoRiga.Colore
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemColorEdit
                el.Tag = "##colore##"
                riga.Properties.RowEdit = el
                riga.Properties.Value = Color.IndianRed
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore
            Case TipoRiga.Periodi
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                el.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor     'non permette la modifica del testo, solo la scelta da parte del combo
                el.Tag = "##PERIODO##" 'periodi
                Dim val As New List(Of String)(Periodi.Keys)
                For Each v As String In val
                    el.Items.Add(v)
                Next
                riga.Properties.RowEdit = el
                riga.Properties.Value = val.Item(0)
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore
            Case TipoRiga.NumeroIntero
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
                el.Tag = "###numerointero##"
                el.IsFloatValue = False
                el.MinValue = 0     '###32768 A 32767 INTERO BIG DB, 
                el.MaxValue = 32767
                riga.Properties.RowEdit = el
                riga.Properties.Value = 0.0F
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e cojn la parola finale che identifica lo stato del comprimi/espandi all'interno della griglia che contiene tutto
            Case TipoRiga.NumeroInteroSegno
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
                el.Tag = "###numerointero##"
                el.IsFloatValue = False
                el.MinValue = -32767     '###32768 A 32767 INTERO BIG DB, 
                el.MaxValue = 32767
                riga.Properties.RowEdit = el
                riga.Properties.Value = 0.0F
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e cojn la parola finale che identifica lo stato del comprimi/espandi all'interno della griglia che contiene tutto
            Case TipoRiga.Numero
                riga.Properties.Format.FormatType = DevExpress.Utils.FormatType.Numeric
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemCalcEdit
                el.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
                el.Mask.EditMask = "n2"
                el.Precision = 2
                el.Mask.UseMaskAsDisplayFormat = True
                riga.Properties.RowEdit = el
                riga.Properties.Value = 0.0F
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore
            Case TipoRiga.CampiNumero
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
                el.Tag = "##campinumero##"
                el.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor     'non permette la modifica del testo, solo la scelta del pulsante
                AddHandler el.ButtonClick, AddressOf BottoneCampiNumero
                riga.Properties.RowEdit = el
                riga.Properties.Value = ""
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore
            Case TipoRiga.CampiTesto
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
                el.Tag = "##campitesto##"
                el.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor     'non permette la modifica del testo, solo la scelta del pulsante
                AddHandler el.ButtonClick, AddressOf BottoneCampiTesto
                riga.Properties.RowEdit = el
                riga.Properties.Value = ""
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore
            Case TipoRiga.CampiSottoTabella
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
                el.Tag = "##campisottotabella##"
                el.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor     'non permette la modifica del testo, solo la scelta del pulsante
                AddHandler el.ButtonClick, AddressOf BottoneCampiSottoTabella
                riga.Properties.RowEdit = el
                riga.Properties.Value = ""
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore
            Case TipoRiga.CampiData
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
                el.Tag = "##campidata##"
                el.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor     'non permette la modifica del testo, solo la scelta del pulsante
                AddHandler el.ButtonClick, AddressOf BottoneCampiData
                riga.Properties.RowEdit = el
                riga.Properties.Value = ""
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore

            Case TipoRiga.CampiImmagini
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
                el.Tag = "##campiimmagini##"
                el.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor     'non permette la modifica del testo, solo la scelta del pulsante
                AddHandler el.ButtonClick, AddressOf BottoneCampiImmagini
                riga.Properties.RowEdit = el
                riga.Properties.Value = ""
                riga.Tag = New Object() {Verbo, RigaPadre, "[]"}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore

            Case TipoRiga.CampiCheck
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
                el.Tag = "##campicheck##"
                el.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor     'non permette la modifica del testo, solo la scelta del pulsante
                AddHandler el.ButtonClick, AddressOf BottoneCampiCheck
                riga.Properties.RowEdit = el
                riga.Properties.Value = ""
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore


            Case TipoRiga.ElencoTabelle
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                el.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor     'non permette la modifica del testo, solo la scelta da parte del combo
                el.Tag = "##elencotabelle##"
                Dim ln As Dictionary(Of String, Double) = NT.Sistema.ElencoTabelle
                Dim val As New List(Of String)(ln.Keys)

                el.Items.Add("")
                Dim pos As Boolean = False
                For Each v As String In val
                    pos = True      'all'inizio tutte possibili
                    If LCase$(Mid$(v, 1, 3)) = "so_" Or LCase$(Mid$(v, 1, 3)) = "lo_" Then pos = False
                    If v = "info" Then pos = False
                    If NT.SuperU Then pos = True

                    If pos Then
                        el.Items.Add(v)
                    End If
                Next
                riga.Properties.RowEdit = el
                riga.Properties.Value = ""
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore

            Case TipoRiga.Testo
                riga.Properties.Value = ""
                riga.Tag = New Object() {Verbo, RigaPadre, ""}

            Case TipoRiga.Password
                riga.Properties.Value = ""
                Dim ps As New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
                ps.UseSystemPasswordChar = True
                riga.Properties.RowEdit = ps
                riga.Tag = New Object() {Verbo, RigaPadre, ""}

            Case TipoRiga.CategorieUtenti
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit
                el.Tag = "##categorieutenti##"
                For Each f In NT.Sistema.CategorieUtenti
                    el.Items.Add(f.NomeCategoria)
                Next
                riga.Properties.RowEdit = el
                riga.Properties.Value = ""
                riga.Tag = New Object() {Verbo, RigaPadre, ""}

            Case TipoRiga.TestoBottone, TipoRiga.TestoBottone2
                Dim el As New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
                el.Tag = "##abbinamento##"
                el.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor     'non permette la modifica del testo, solo la scelta del pulsante
                If Tipo = TipoRiga.TestoBottone Then
                    AddHandler el.ButtonClick, AddressOf BottoneBottone
                End If
                If Tipo = TipoRiga.TestoBottone2 Then
                    AddHandler el.ButtonClick, AddressOf BottoneBottone2
                End If

                riga.Properties.RowEdit = el
                riga.Properties.Value = ""
                riga.Tag = New Object() {Verbo, RigaPadre, ""}     '...agg. categoria che fa da padre a questo campo e nel terzo campo stato del figlio nella riga superiore

        End Select
        VGridControl2.Rows.Add(riga)
        Return riga
    End Function

    Event ControllaValori(ByVal F As FSceltaSuVGriglia)

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        PremutoInvio()
    End Sub

    Sub PremutoInvio()
        VGridControl2.CloseEditor()
        VGridControl2.PostEditor()
        RaiseEvent ControllaValori(Me)

        If ValoriControllati Then
            ChiusoConX = False
            Close()
        End If
    End Sub

    Private Sub VGridControl2_EditorKeyDown(sender As Object, e As KeyEventArgs) Handles VGridControl2.EditorKeyDown
        If e.KeyValue = 13 And UsaInvio Then
            PremutoInvio()
        End If

    End Sub
End Class
