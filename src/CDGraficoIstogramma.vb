' A dashboard histogram widget that implements IWidget for its host CDashBoard, keeping its
' settings in a JSON object with TITLE, PERIOD and a SERIES array. ImpostaParametri loads that
' object into a grid dialog with ten series slots, writes the edited values back, then saves the
' dashboard through Padre, syncs, and refreshes the data. The Parametri getter rewrites TITLE from
' the raw title on every read, and the setter copies TITLE back into the title and the caption.
' Clicking PictureBox1 rebuilds the widget menu from the panel kept in Tag.
Partial Class CDGraficoIstogramma
    Implements IWidget
    Public Property VisualizzaBordo As Boolean Implements IWidget.VisualizzaBordo 'METODO OBBLIGATORIO
        Get
            ' Only the Default style counts as bordered, so any other border style reads as False.
            If Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default Then Return True Else Return False
        End Get
        Set(value As Boolean) 'METODO OBBLIGATORIO
            If value Then
                Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default
            Else
                ' Turning the border off also collapses the second row and first column, hides
                ' Panel1, and restyles the title; the True branch restores only the border style
                ' and none of these layout changes.
                Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
                Me.TableLayoutPanel1.RowStyles(1).Height = 0
                Me.Panel1.Visible = False
                Me.LabelControl1.BackColor = MMain.NT.ColoreSfondo
                Me.LabelControl2.BackColor = MMain.NT.ColoreSfondo
                Me.TableLayoutPanel2.BackColor = MMain.NT.ColoreSfondo
                Me.LabelControl1.Font = New Font(LabelControl1.Font.Name, 14)
                Me.LabelControl1.ForeColor = Color.Gray
                Me.TableLayoutPanel2.ColumnStyles(0).Width = 0
            End If
        End Set
    End Property
    ''' <summary>
    ''' Shows the translated SETPARAM prompt and drops every chart series, leaving an empty chart.
    ''' </summary>
    Private Sub Resetta()
        Me.LabelControl2.Text = MMain.NT.TR("SETPARAM")
        Me.ChartControl1.Series.Clear()
    End Sub

    ''' <summary>
    ''' PictureBox1_Click casts this value to the Panel that hosts the widget.
    ''' </summary>
    Public Property TagC As Object Implements IWidget.TagC  'METODO OBBLIGATORIO
        Get
            Return Me.Tag
        End Get
        Set(value As Object)
            Me.Tag = value
        End Set
    End Property

    Public Property DockC As DockStyle Implements IWidget.DockC 'METODO OBBLIGATORIO
        Get
            Return Me.Dock
        End Get
        Set(value As DockStyle)
            Me.Dock = value
        End Set
    End Property

    ' - Corrisponde ai parametri della versione app.
    ' - La variabile deve essere aggiornata subito prima del salvataggio della dashboard in cloud e nel seguente; viceversa, la variabile deve prendere i valori del cloud appena prima del caricamento della dashboard.
    ' - Nel codice successivo la stringa DEVE apparire cosí:
    '   Public Property Parametri As Newtonsoft.Json.Linq.JObject Implements IWidget.Parametri
    Private _Parametri As New Newtonsoft.Json.Linq.JObject
    Public Property Parametri() As Newtonsoft.Json.Linq.JObject Implements IWidget.Parametri
        Get
            ' JObject.Add throws on a duplicate key, so the old TITLE is removed first; every read
            ' refreshes TITLE from the raw title and returns the live object, not a copy.
            _Parametri.Remove("TITLE")
            _Parametri.Add("TITLE", Me.Titolo)
            Return _Parametri
        End Get
        Set(value As Newtonsoft.Json.Linq.JObject)
            _Parametri = value
            ' An empty object leaves the title untouched, but a non-empty one must carry TITLE,
            ' because its ToString is read without a check.
            If _Parametri.Count > 0 Then
                Titolo = _Parametri("TITLE").ToString
                ' The caption shows the TRD translation, while Titolo keeps the raw text that the
                ' getter writes back.
                LabelControl1.Text = MMain.NT.TRD(Titolo)
            End If
        End Set
    End Property

    Public Sub ImpostaParametri() Implements IWidget.ImpostaParametri

        Dim FS As New FSceltaSuVGriglia
        FS.Text = MMain.NT.TR("PARAMHISTOGRAM")
        FS.AggiungiRiga(MMain.NT.TR("TITLE"), "NOME", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
        FS.Valore("NOME") = Titolo

        FS.AggiungiRiga(MMain.NT.TR("PERIOD"), "PERIODO", FSceltaSuVGriglia.TipoRiga.Periodi, Nothing)
        Dim O As Object = _Parametri("PERIOD")
        ' A missing PERIOD opens the dialog at 0.
        If Not IsNothing(O) Then FS.Valore("PERIODO") = O Else FS.Valore("PERIODO") = 0

        Dim ArrayP As Newtonsoft.Json.Linq.JArray = _Parametri("SERIES")
        If IsNothing(ArrayP) Then ArrayP = New Newtonsoft.Json.Linq.JArray

        ' Row keys carry the slot number as a suffix, for example "TABELLA3" and "COLORE3" for
        ' slot 3.
        For I As Integer = 1 To 10
            FS.AggiungiRigaCategoria(MMain.NT.TR("SERIES") & "  " & I.ToString, "")
            FS.AggiungiRiga(MMain.NT.TR("LABEL"), "ETICHETTA" & I.ToString, FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
            FS.AggiungiRiga(MMain.NT.TR("TABLE"), "TABELLA" & I.ToString, FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
            ' These field rows are linked to the slot's table editor, so the fields they offer
            ' follow the table chosen in the same slot.
            FS.AggiungiRiga(MMain.NT.TR("FIELDDATE"), "CAMPODATA" & I.ToString, FSceltaSuVGriglia.TipoRiga.CampiData, FS.RigaEditor("TABELLA" & I.ToString))
            FS.AggiungiRiga(MMain.NT.TR("FIELDTOMISURE"), "CAMPOCONTROLLO" & I.ToString, FSceltaSuVGriglia.TipoRiga.CampiNumero, FS.RigaEditor("TABELLA" & I.ToString))
            FS.AggiungiRiga(MMain.NT.TR("ARGUMENTFIELD"), "CAMPOARGOMENTO" & I.ToString, FSceltaSuVGriglia.TipoRiga.CampiTotali, FS.RigaEditor("TABELLA" & I.ToString))
            FS.AggiungiRiga(MMain.NT.TR("COLOR"), "COLORE" & I.ToString, FSceltaSuVGriglia.TipoRiga.Colore, Nothing)
            FS.AggiungiRiga(MMain.NT.TR("FILTERSQL"), "FILTRO" & I.ToString, FSceltaSuVGriglia.TipoRiga.Testo, Nothing)

            If Not IsNothing(ArrayP) Then
                If ArrayP.Count >= I Then
                    Dim O1 As Object = ArrayP(I - 1)("TABLE")
                    If Not IsNothing(O1) Then FS.Valore("TABELLA" & I.ToString) = O1 Else FS.Valore("TABELLA" & I.ToString) = ""
                    O1 = ArrayP(I - 1)("CDATE")
                    If Not IsNothing(O1) Then FS.Valore("CAMPODATA" & I.ToString) = O1 Else FS.Valore("CAMPODATA" & I.ToString) = ""
                    O1 = ArrayP(I - 1)("CNUMBER")
                    If Not IsNothing(O1) Then FS.Valore("CAMPOCONTROLLO" & I.ToString) = O1 Else FS.Valore("CAMPOCONTROLLO" & I.ToString) = ""
                    O1 = ArrayP(I - 1)("COLOR")
                    ' COLOR is stored as an integer and converted through NT.COLORE, and a missing
                    ' colour shows as red.
                    If Not IsNothing(O1) Then FS.Valore("COLORE" & I.ToString) = MMain.NT.COLORE(CInt(O1)) Else FS.Valore("COLORE" & I.ToString) = Color.Red
                    O1 = ArrayP(I - 1)("SQL")
                    If Not IsNothing(O1) Then FS.Valore("FILTRO" & I.ToString) = O1 Else FS.Valore("FILTRO" & I.ToString) = ""
                    O1 = ArrayP(I - 1)("LABEL")
                    If Not IsNothing(O1) Then FS.Valore("ETICHETTA" & I.ToString) = O1 Else FS.Valore("ETICHETTA" & I.ToString) = ""
                    O1 = ArrayP(I - 1)("CARGUMENT")
                    If Not IsNothing(O1) Then FS.Valore("CAMPOARGOMENTO" & I.ToString) = O1 Else FS.Valore("CAMPOARGOMENTO" & I.ToString) = ""
                End If
            End If
        Next

        FS.Height = 400
        FS.ShowDialog()
        ' Closing with X discards every edit, and nothing is saved.
        If FS.ChiusoConX Then Return
        Me.Titolo = FS.Valore("NOME")
        Me.LabelControl1.Text = MMain.NT.TRD(FS.Valore("NOME"))

        ' JObject.Add throws on an existing key, so the old value is removed first.
        _Parametri.Remove("PERIOD")
        _Parametri.Add("PERIOD", CInt(FS.Valore("PERIODO")))

        ' Only slots with a non-empty table are kept, and they are packed together; filled slots 1
        ' and 4 become elements 0 and 1, so slot 4 reopens as slot 2.
        Dim Array As New Newtonsoft.Json.Linq.JArray
        For I As Integer = 1 To 10
            Dim O1 As String = FS.Valore("TABELLA" & I.ToString)
            If O1 <> "" Then
                Dim O2 As New Newtonsoft.Json.Linq.JObject From {
            {"TABLE", O1},
            {"CDATE", FS.Valore("CAMPODATA" & I.ToString).ToString},
            {"LABEL", FS.Valore("ETICHETTA" & I.ToString).ToString},
            {"CNUMBER", FS.Valore("CAMPOCONTROLLO" & I.ToString).ToString},
            {"CARGUMENT", FS.Valore("CAMPOARGOMENTO" & I.ToString).ToString},
            {"COLOR", CInt(MMain.NT.COLORE(FS.Valore("COLORE" & I.ToString)))},
            {"SQL", FS.Valore("FILTRO" & I.ToString).ToString}
            }
                Array.Add(O2)
            End If
        Next

        _Parametri.Remove("SERIES")
        _Parametri.Add("SERIES", Array)
        ' _Parametri is complete before the save, then the sync runs and the chart reloads with
        ' the new series.
        Me.Padre.SalvaDashBoard(MMain.NT.Sistema.NomeUtente, True)
        MMain.FM.SincronizzaSilenzioso()
        Me.AggiornaDati("")
    End Sub


    Private _Padre As CDashBoard
    Public Property Padre As CDashBoard Implements IWidget.Padre
        Get
            Return _Padre
        End Get
        Set(value As CDashBoard)
            _Padre = value
        End Set
    End Property

    ''' <summary>
    ''' Fixed type that tells the dashboard which widget this is.
    ''' </summary>
    Private _TipoWidget As CDashBoard.TipoWidget = CDashBoard.TipoWidget.GraficoIstogramma 'DA NON TOCCARE
    Public ReadOnly Property TipoWidget As CDashBoard.TipoWidget Implements IWidget.TipoWidget
        Get
            Return _TipoWidget
        End Get
    End Property

    Private _NomeWidget As String = MMain.NT.TR("CHARTHISTOGRAM")  'METODO OBBLIGATORIO
    Public Property NomeWidget As String Implements IWidget.NomeWidget  'METODO OBBLIGATORIO
        Get
            Return _NomeWidget
        End Get
        Set(value As String)
            _NomeWidget = value
        End Set
    End Property
    ''' <summary>
    ''' Raw title, translated through TRD only for display.
    ''' </summary>
    Private Titolo As String = MMain.NT.TR("CHART")


    ''' <summary>
    ''' Until Parametri is assigned, the caption shows the default title without TRD.
    ''' </summary>
    Public Sub New()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Me.LabelControl1.Text = Titolo

    End Sub
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' This local Panel1 shadows the designer field; the Tag panel's first child is taken as
        ' this widget for the menu.
        Dim Panel1 As Panel = Me.Tag
        Dim Componente As IWidget = Panel1.Controls(0)
        MMain.FM.ResettaPopMenu()
        Padre.CreaMenuWidget(Componente, Panel1)
    End Sub

    ''' <summary>
    ''' Callback signature that takes a table name.
    ''' </summary>
    Public Delegate Sub CallBackAggiornaDati(NomeTabella As String)

End Class
