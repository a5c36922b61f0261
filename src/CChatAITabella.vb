' Shows one AI chat answer as a rounded panel holding a data grid, a status label and two icons,
' with a person icon beside it on the left or right. The Risposta setter turns the answer's
' body.result.data.records array into a DataTable, binds it to the grid, hides internal columns
' and fills the seconds/token label. The Messaggio setter then sizes the grid, the panels and the
' control from the bound row count and rounds Panel1's corners. Because that sizing reads
' Griglia.DataSource, the height reflects the rows only after Risposta has been set.
' PosizioneSinistra reads Me.Width and Panel1.Width, so the width and LarghezzaQuadro are set
' before it.
Imports System.Windows.Forms
Imports DevExpress.XtraBars.Docking2010
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Columns

Public Class CChatAITabella
    Implements IChatQuadro
    Private _Messaggio As String = ""
    ''' <summary>
    ''' Keeps the whole answer object; the Risposta setter and both icon click handlers read it.
    ''' </summary>
    Private _Risposta As JObject = Nothing
    Private _VisualizzaToolbar As Boolean = False

    ''' <summary>
    ''' Field names whose grid columns are hidden once an answer is bound; name prefixes are checked
    ''' separately in the Risposta setter.
    ''' </summary>
    Private colonnenascoste As New List(Of String)

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        PictureBox2.Image = My.Resources.Resources.promtp16
        PictureBox3.Image = My.Resources.Resources.ritorno16
        colonnenascoste.Add("gguid")
        colonnenascoste.Add("arc")
        colonnenascoste.Add("dsc")
        colonnenascoste.Add("dsp")
        colonnenascoste.Add("dsq1")
        colonnenascoste.Add("dsq2")
        colonnenascoste.Add("eli")
        colonnenascoste.Add("exp")
        colonnenascoste.Add("gguidp")
        colonnenascoste.Add("ind")
        colonnenascoste.Add("tap")
        colonnenascoste.Add("tid")
        colonnenascoste.Add("tidc")
        colonnenascoste.Add("ut")
        colonnenascoste.Add("uta")
        colonnenascoste.Add("utc")
        ' With no data source, a Messaggio set before Risposta takes the empty-label branch and is
        ' 50 pixels high.
        Griglia.DataSource = Nothing

    End Sub


    ''' <summary>
    ''' Only stores the flag; the Risposta setter clears it when given Nothing.
    ''' </summary>
    Public Property VisualizzaToolBar As Boolean
        Get
            Return _VisualizzaToolbar
        End Get
        Set(value As Boolean)
            _VisualizzaToolbar = value
        End Set
    End Property



    Public Property Messaggio As String Implements IChatQuadro.Messaggio
        Get
            Return _Messaggio
        End Get
        Set(value As String)
            _Messaggio = value
            Panel2.Visible = True
            Dim h As Integer = 300
            ' The data source is cast to DataTable, the only type the Risposta setter binds.
            If IsNothing(Griglia.DataSource) OrElse CType(Griglia.DataSource, DataTable).Rows.Count = 0 Then
                Griglia.Visible = False
                LabelControl2.Visible = True
                h = 50
                LabelControl2.Height = h
            Else
                Griglia.Visible = True
                LabelControl2.Visible = False
                ' Each row adds 25 pixels to a 50-pixel base, capped at 300: 4 rows give 150, 10
                ' rows give exactly 300, and 12 rows would give 350 and are cut to 300.
                h = CType(Griglia.DataSource, DataTable).Rows.Count * 25 + 50
                If h > 300 Then h = 300
                Griglia.Height = h
            End If
            Dim hb As Integer = 0
            hb = Panel2.Height
            ' Panel1 fits the content, a 10-pixel margin and the bottom bar Panel2, and the
            ' control adds 20 more; with 4 rows and a 30-pixel bar, Panel1 is 190 high and the
            ' control 210.
            Panel1.Height = h + 10 + hb
            Me.Height = Panel1.Height + 20

            ' The region is built from the current size, so it is rebuilt after each height
            ' change; otherwise the clip would keep the old shape.
            RoundPanelCorners(Panel1, 10)

        End Set
    End Property

    ''' <summary>
    ''' Clips the panel to a rectangle with arc corners by replacing its Region. Each arc's bounding
    ''' square is radius wide, so a radius of 10 gives corners curving over 5 pixels. The old region
    ''' is disposed only after the new one is assigned, so the panel never holds a disposed region.
    ''' </summary>
    Private Sub RoundPanelCorners(panel As Panel, radius As Integer)
        ' Crea un percorso per i bordi arrotondati
        Dim path As New System.Drawing.Drawing2D.GraphicsPath()
        path.StartFigure()
        path.AddArc(New Rectangle(0, 0, radius, radius), 180, 90) ' Angolo in alto a sinistra
        path.AddArc(New Rectangle(panel.Width - radius, 0, radius, radius), -90, 90) ' Angolo in alto a destra
        path.AddArc(New Rectangle(panel.Width - radius, panel.Height - radius, radius, radius), 0, 90) ' Angolo in basso a destra
        path.AddArc(New Rectangle(0, panel.Height - radius, radius, radius), 90, 90) ' Angolo in basso a sinistra
        path.CloseFigure()

        ' Applica il percorso come regione del pannello
        Dim oldRegion As Region = panel.Region
        panel.Region = New Region(path)
        If oldRegion IsNot Nothing Then oldRegion.Dispose()
        path.Dispose()
    End Sub


    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        If IsNothing(_Risposta) = False Then

            _Risposta.TryGetValue("prompt", Nothing)
        End If
    End Sub


    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        If IsNothing(_Risposta) = False Then

            _Risposta.TryGetValue("body", Nothing)
        End If
    End Sub

    Public Property Alto As Integer Implements IChatQuadro.Alto
        Get
            Return Me.Top
        End Get
        Set(value As Integer)
            Me.Top = value
        End Set
    End Property

    Public Property Larghezza As Integer Implements IChatQuadro.Larghezza
        Get
            Return Me.Width
        End Get
        Set(value As Integer)
            Me.Width = value
        End Set
    End Property

    Public Property Risposta As JObject Implements IChatQuadro.Risposta
        Get
            Return _Risposta
        End Get
        Set(value As JObject)
            _Risposta = value
            ' Nothing clears the toolbar flag and returns, leaving the grid, icons and label as
            ' they were.
            If IsNothing(_Risposta) Then
                Me.VisualizzaToolBar = False

                Exit Property
            End If


            ' The answer is expected to hold body.query, body.result.result and
            ' body.result.data.records; these lookups index straight into them.
            Dim root As JObject = _Risposta("body")
            Dim domanda As String = root("query").ToString
            Dim risposta As JObject = root("result")
            Dim cosa As String = risposta("result").ToString

            If cosa = "KO" Then
            End If
            Dim gdati As JObject = risposta("data")
            Dim err As Boolean = gdati("error")
            Dim ghead As JArray = gdati("records")

            Dim TipiColonne As New List(Of String)
            Dim dati As New DataTable
            ' Column types come from the first record only, because of the Exit For below. A JSON
            ' string becomes a String column. A value whose text is 14 characters long becomes
            ' DateTime when NT.NumToTid(value, True) is not Nothing, and Double otherwise. Any
            ' other value, such as 5, becomes Double. An empty records array leaves the table with
            ' no columns.
            For Each item As JObject In ghead
                For Each ppt As JProperty In item.Properties()
                    If ppt.Value.Type = JTokenType.String Then
                        Dim c As New DataColumn
                        c.ColumnName = ppt.Name
                        c.DataType = System.Type.GetType("System.String")
                        dati.Columns.Add(c)
                    ElseIf Len(ppt.Value.ToString) = 14 Then
                        If NT.NumToTid(ppt.Value, True) = Nothing Then
                            Dim c As New DataColumn
                            c.ColumnName = ppt.Name
                            c.DataType = System.Type.GetType("System.Double")
                            dati.Columns.Add(c)
                        Else
                            Dim c As New DataColumn
                            c.ColumnName = ppt.Name
                            c.DataType = System.Type.GetType("System.DateTime")
                            dati.Columns.Add(c)
                            ' Only DateTime columns are listed here, so the fill loop knows which
                            ' values to pass through NT.NumToTid.
                            TipiColonne.Add(ppt.Name)
                        End If
                    Else
                        Dim c As New DataColumn
                        c.ColumnName = ppt.Name
                        c.DataType = System.Type.GetType("System.Double")
                        dati.Columns.Add(c)
                    End If


                Next
                Exit For
            Next
            If IsNothing(dati) = False Then
                ' Each record becomes one row filled by the first record's column names, so fields
                ' that appear only in later records are dropped.
                For Each item As JObject In ghead
                    Dim riga As DataRow = dati.NewRow
                    For Each colonna As DataColumn In dati.Columns
                        If TipiColonne.Contains(colonna.ColumnName) Then
                            ' A zero value leaves the date cell unset instead of converting it.
                            If CLng(item(colonna.ColumnName)) = 0 Then
                            Else
                                riga.Item(colonna.ColumnName) = NT.NumToTid(item(colonna.ColumnName), False)
                            End If
                        Else
                            riga.Item(colonna.ColumnName) = item(colonna.ColumnName)
                        End If
                    Next

                    dati.Rows.Add(riga)

                Next
                ' An empty table shows the label instead of the grid; a non-empty one leaves
                ' visibility to the Messaggio setter.
                If dati.Rows.Count = 0 Then
                    LabelControl2.Visible = True
                    Griglia.Visible = False
                End If

                Griglia.DataSource = dati

                Dim dfg As Integer = dati.Rows.Count
            End If
            ' BeginUpdate and EndUpdate batch the visibility changes into one update of the view.
            VistaGriglia.BeginUpdate()
            For Each cc As GridColumn In VistaGriglia.Columns
                If colonnenascoste.Contains(cc.FieldName) Then
                    cc.Visible = False
                End If
                ' Mid from position 1 returns the first n characters, or the whole name when it is
                ' shorter, so a name such as "dat" does not match the "dat_" prefix.
                If Mid(cc.FieldName, 1, 6) = "gguid_" Then
                    cc.Visible = False
                End If
                If Mid(cc.FieldName, 1, 4) = "dat_" Then
                    cc.Visible = False
                End If
                If Mid(cc.FieldName, 1, 6) = "thumb_" Then
                    cc.Visible = False
                End If
                If Mid(cc.FieldName, 1, 4) = "lat_" Then
                    cc.Visible = False
                End If
                If Mid(cc.FieldName, 1, 4) = "lng_" Then
                    cc.Visible = False
                End If

            Next
            VistaGriglia.EndUpdate()
            ' An answer without the key disables the matching icon, and an answer that has it
            ' enables it again.
            If _Risposta.TryGetValue("prompt", Nothing) = False Then
                PictureBox2.Enabled = False
            Else
                PictureBox2.Enabled = True
            End If

            If _Risposta.TryGetValue("body", Nothing) = False Then
                PictureBox3.Enabled = False
            Else
                PictureBox3.Enabled = True
            End If


            ' With both keys the label reads "Sec. 3 - Token 120", and with only the token it
            ' reads "Token 120". If neither key is present, the text is cleared but the label's
            ' visibility is left as it was.
            LabelControl1.Text = ""
            If _Risposta.TryGetValue("seconds", Nothing) = True Then
                LabelControl1.Text = "Sec. " & _Risposta("seconds").ToString
                LabelControl1.Visible = True
            End If
            If _Risposta.TryGetValue("token", Nothing) = True Then
                If LabelControl1.Text <> "" Then
                    LabelControl1.Text &= " - Token " & _Risposta("token").ToString
                Else
                    LabelControl1.Text = "Token " & _Risposta("token").ToString

                End If
                LabelControl1.Visible = True
            End If

        End Set
    End Property

    Public Property ColoreSfondo As Color Implements IChatQuadro.ColoreSfondo
        Get
            Return Me.BackColor
        End Get
        Set(value As Color)
            Me.BackColor = value
        End Set
    End Property

    Public Property IconaPersona As Image Implements IChatQuadro.IconaPersona
        Get
            Return PictureBox1.Image
        End Get
        Set(value As Image)
            PictureBox1.Image = value
        End Set
    End Property

    Public Property PosizioneSinistra As Boolean Implements IChatQuadro.PosizioneSinistra
        Get
            ' Left placement is detected only by Panel1.Left being exactly 10, the value the
            ' setter uses.
            If Panel1.Left = 10 Then Return True Else Return False
        End Get
        Set(value As Boolean)
            If value Then
                Panel1.Left = 10
                PictureBox1.Left = Panel1.Left + Panel1.Width + 5
                PictureBox1.Top = Panel1.Top
            Else
                ' Right placement uses the current control and panel widths. With a 600-wide
                ' control and a 400-wide panel, the panel starts at 190 and the person icon sits 5
                ' pixels to its left.
                Panel1.Left = Me.Width - Me.LarghezzaQuadro - 10
                PictureBox1.Left = Panel1.Left - PictureBox1.Width - 5
                PictureBox1.Top = Panel1.Top
            End If
        End Set
    End Property

    Public Property LarghezzaQuadro As Integer Implements IChatQuadro.LarghezzaQuadro
        Get
            Return Panel1.Width
        End Get
        Set(value As Integer)
            ' The stored width is 20 less than the value given, so setting 420 makes the getter
            ' return 400. The grid is inset 5 pixels on each side, and the empty label takes the
            ' grid's place and width.
            Panel1.Width = value - 20
            Panel2.Width = Panel1.Width
            Griglia.Left = 5
            Griglia.Top = 5
            Griglia.Width = Panel1.Width - 10

            ' AnchorStyles values are distinct bit flags, so adding them combines them like Or;
            ' the panels and the grid then stretch with the control's width.
            Panel1.Anchor = AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Top
            Panel2.Anchor = AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right
            Griglia.Anchor = AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Top
            LabelControl2.Left = Griglia.Left
            LabelControl2.Top = Griglia.Top
            LabelControl2.Width = Griglia.Width
        End Set


    End Property


    Public Property ColoreBarra As Color Implements IChatQuadro.ColoreBarra
        Get
            Return Panel2.BackColor
        End Get
        Set(value As Color)
            Panel2.BackColor = value
        End Set
    End Property

    Public Property ColoreTesto As Color Implements IChatQuadro.ColoreTesto
        Get

        End Get
        Set(value As Color)

        End Set
    End Property

    Public Property ColoreQuadro As Color Implements IChatQuadro.ColoreQuadro
        Get
            Return Panel1.BackColor
        End Get
        Set(value As Color)
            Panel1.BackColor = value
        End Set
    End Property
End Class
