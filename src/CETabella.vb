' This is a table field control. It implements IECampo, but most of its members are stubs; margin,
' dock and background color are the only ones passed through to the base control. Setting
' NomeTabella reads the table's parameters from so_tables and loads a one-row preview whose cells
' show each column name in brackets. It then adds a read-only grid column for each displayable
' so_fields entry that ElencoCampiEffettivi also lists. ApplicaParametri can later override auto
' width, row height and per-column order, width, colors and font from a JObject. Mouse handlers
' hot-track the row under the pointer and send clicks on cells and picture boxes to
' Cella.Dettaglio, which builds menus or moves the control up or down.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports Newtonsoft.Json.Linq

Friend Class CETabella
    Implements IECampo

    ''' <summary>
    ''' Does nothing; the method exists only to satisfy IECampo.
    ''' </summary>
    Public Sub Ridimensiona() Implements IECampo.Ridimensiona

    End Sub

    ''' <summary>
    ''' Margini and DockC read and write the base control's Margin and Dock directly.
    ''' </summary>
    Public Property Margini As Padding Implements IECampo.Margini
        Get
            Return MyBase.Margin
        End Get
        Set(value As Padding)
            MyBase.Margin = value
        End Set
    End Property

    Public Property DockC As DockStyle Implements IECampo.DockC
        Get
            Return MyBase.Dock
        End Get
        Set(value As DockStyle)
            MyBase.Dock = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns Nothing and the setter discards the value, so nothing is stored or
    ''' applied.
    ''' </summary>
    Public Property FontEtichetta As Drawing.Font Implements IECampo.FontEtichetta
        Get
            Return Nothing
        End Get
        Set(value As Drawing.Font)

        End Set
    End Property

    ''' <summary>
    ''' Color is a structure, so returning Nothing gives Color.Empty; assigned colors are dropped.
    ''' </summary>
    Public Property ColoreEtichetta As Drawing.Color Implements IECampo.ColoreEtichetta
        Get
            Return Nothing
        End Get
        Set(value As Drawing.Color)

        End Set
    End Property

    ''' <summary>
    ''' Unlike the other colour properties, this one maps onto the base control's BackColor.
    ''' </summary>
    Public Property ColoreSfondoEtichetta As Drawing.Color Implements IECampo.ColoreSfondoEtichetta
        Get
            Return MyBase.BackColor
        End Get
        Set(value As Drawing.Color)
            MyBase.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Always reads as an empty string and ignores assignments; the visible caption is set from
    ''' NomeTabella through Label1.
    ''' </summary>
    Public Property Etichetta As String Implements IECampo.Etichetta
        Get
            Return ""
        End Get
        Set(value As String)

        End Set
    End Property

    ''' <summary>
    ''' ColoreCampo, BordoCampo, FontCampo and ColoreSfondoCampo keep nothing either: reads give
    ''' Color.Empty or Nothing.
    ''' </summary>
    Public Property ColoreCampo As Drawing.Color Implements IECampo.ColoreCampo
        Get
            Return Nothing
        End Get
        Set(value As Drawing.Color)

        End Set
    End Property

    Public Property BordoCampo As Drawing.Color Implements IECampo.BordoCampo
        Get
            Return Nothing
        End Get
        Set(value As Drawing.Color)

        End Set
    End Property

    Private _Cella As CECella = Nothing
    Public Property Cella As CECella Implements IECampo.Cella
        Get
            Return _Cella
        End Get
        Set(value As CECella)
            _Cella = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing; the per-column CCampo objects live in ElencoCampi and in each grid column's
    ''' Tag instead.
    ''' </summary>
    Public Property Campo As CDati.CCampo Implements IECampo.Campo
        Get
            Return Nothing
        End Get
        Set(value As CDati.CCampo)

        End Set
    End Property

    ''' <summary>
    ''' Always Nothing, so callers that use Pulsante must handle a missing picture box.
    ''' </summary>
    Public ReadOnly Property Pulsante As PictureBox Implements IECampo.Pulsante
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Label width defaults to 100 and is only stored here.
    ''' </summary>
    Private _Letichetta As Integer = 100
    Public Property LEtichetta As Integer Implements IECampo.LEtichetta
        Get
            Return _Letichetta
        End Get
        Set(value As Integer)
            _Letichetta = value
        End Set
    End Property

    Public Property FontCampo As Drawing.Font Implements IECampo.FontCampo
        Get
            Return Nothing
        End Get
        Set(value As Drawing.Font)

        End Set
    End Property

    Public Property ColoreSfondoCampo As Drawing.Color Implements IECampo.ColoreSfondoCampo
        Get
            Return Nothing
        End Get
        Set(value As Drawing.Color)

        End Set
    End Property

    ''' <summary>
    ''' Defaults to -1 and is only stored; nothing in this class reads it.
    ''' </summary>
    Private _AltezzaControllo As Integer = -1
    Public Property AltezzaControllo As Integer Implements IECampo.AltezzaControllo
        Get
            Return _AltezzaControllo
        End Get
        Set(value As Integer)
            _AltezzaControllo = value
        End Set
    End Property

    Public RigaTabella As DataRow = Nothing

    ''' <summary>
    ''' Keyed by NomeCampo; it stays Nothing until a non-empty NomeTabella is set, and each such
    ''' assignment replaces it with a new dictionary.
    ''' </summary>
    Private _ElencoCampi As Dictionary(Of String, CDati.CCampo)
    Public Property ElencoCampi As Dictionary(Of String, CDati.CCampo)
        Get
            Return _ElencoCampi
        End Get
        Set(value As Dictionary(Of String, CDati.CCampo))
            _ElencoCampi = value
        End Set
    End Property

    Private _NomeTabella As String = ""
    Public Property NomeTabella As String
        Get
            Return _NomeTabella
        End Get
        Set(value As String)

            ' A Nothing value is ignored and keeps the previous name; an empty string is stored
            ' but triggers no rebuild.
            If IsNothing(value) = False Then
                _NomeTabella = value
                If _NomeTabella <> "" Then
                    Label1.Text = _NomeTabella
                    ' BeginDataUpdate must be paired with EndDataUpdate, which is why the early
                    ' exit below calls it before leaving.
                    VistaGriglia.BeginDataUpdate()
                    Try
                        _ElencoCampi = New Dictionary(Of String, CDati.CCampo)
                        ' Single quotes are doubled so the name stays a valid SQL string literal.
                        Dim tabella_sorgente As DataTable = MMain.NT.Sistema.Tabella("SELECT tablelabel,[param] FROM so_tables WHERE tablename='" & Replace(_NomeTabella, "'", "''") & "' AND eli=0")
                        ' With no so_tables row the grid keeps its old columns, while ElencoCampi
                        ' is already reset to empty.
                        If tabella_sorgente.Rows.Count = 0 Then
                            VistaGriglia.EndDataUpdate()
                            Exit Property
                        End If
                        Dim parametri As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(tabella_sorgente.Rows(0)("param"))

                        'PULISCI PARAMETRI------------------------------------------------------------
                        If IsNothing(parametri) = True Then
                            parametri = New Dictionary(Of String, Object)
                            parametri.Add("AW", 1)
                        End If

                        If parametri.ContainsKey("AW") = True Then
                            ' Only a value of exactly 1 enables auto width; for example, AW = 0
                            ' leaves columns at the widths taken from LarghezzaColonna.
                            If parametri.Item("AW") = 1 Then
                                VistaGriglia.OptionsView.ColumnAutoWidth = True
                            Else
                                VistaGriglia.OptionsView.ColumnAutoWidth = False
                            End If
                        Else
                            parametri.Add("AW", 1)
                            VistaGriglia.OptionsView.ColumnAutoWidth = True
                        End If

                        'CREA COLONNE-----------------------------------------------------------------
                        Dim tabella_dati_struttura As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM [" & Replace(_NomeTabella, "]", "]]") & "] WHERE gguidp='' AND eli=0")
                        tabella_dati_struttura.Rows.Clear()
                        Dim tabella_dati As New DataTable
                        For Each colonna As DataColumn In tabella_dati_struttura.Columns
                            Dim colonna_nuova As New DataColumn
                            colonna_nuova.ColumnName = colonna.ColumnName
                            ' Every column is typed as String so the bracketed placeholder text
                            ' fits whatever the source type was.
                            colonna_nuova.DataType = Type.GetType("System.String")
                            tabella_dati.Columns.Add(colonna_nuova)
                        Next
                        Dim riga_nuova As DataRow = tabella_dati.NewRow
                        For Each colonna As DataColumn In tabella_dati_struttura.Columns
                            ' For example, a column named codice shows "[codice]" in the single
                            ' preview row.
                            riga_nuova.Item(colonna.ColumnName) = "[" & colonna.ColumnName & "]"
                        Next
                        tabella_dati.Rows.Add(riga_nuova)
                        Griglia.DataSource = tabella_dati
                        ' Removes any columns already in the view, so only the ones built from
                        ' so_fields below appear.
                        VistaGriglia.Columns.Clear()

                        ' Entries have the form "table|field", which is the form the Contains test
                        ' below builds.
                        Dim elenco_campi_effetivi As List(Of String) = MMain.NT.Sistema.ElencoCampiEffettivi(_NomeTabella)

                        Dim tabella_campi As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(_NomeTabella, "'", "''") & "' AND eli=0 ORDER BY columnindex")
                        For Each riga_campo As DataRow In tabella_campi.Rows
                            ' A field becomes a column only if it is listed as an effective field,
                            ' NPER judges it displayable, and it is neither a separator nor a
                            ' button type.
                            If elenco_campi_effetivi.Contains(_NomeTabella & "|" & riga_campo.Item("fieldname")) = True And MMain.NT.NPER(riga_campo.Item("displayable")) = True And riga_campo.Item("fieldtype") <> CDati.TipoCampo.Separatore And riga_campo.Item("fieldtype") <> CDati.TipoCampo.Pulsante Then
                                Dim c As CDati.CCampo = MMain.DB.CreaCCampo(riga_campo)
                                Dim colonna As New DevExpress.XtraGrid.Columns.GridColumn
                                ' A duplicate NomeCampo makes Add throw; the Catch shows the
                                ' message and stops adding later columns, but EndDataUpdate still
                                ' runs.
                                _ElencoCampi.Add(c.NomeCampo, c)
                                ' The header has two lines: the label, then the field name in
                                ' brackets.
                                colonna.Caption = c.EtichettaCampo2 & vbNewLine & "[" & c.NomeCampo & "]"
                                colonna.FieldName = c.NomeCampo
                                ' Tag holds the CCampo; MouseDown and ApplicaParametri read it
                                ' back with a cast.
                                colonna.Tag = c
                                colonna.Width = c.LarghezzaColonna

                                colonna.AppearanceHeader.Options.UseTextOptions = True
                                colonna.AppearanceHeader.TextOptions.WordWrap = WordWrap.Wrap

                                ' The count is taken before Add, and rows come in columnindex
                                ' order, so positions run 0, 1, 2 in that order.
                                colonna.VisibleIndex = VistaGriglia.Columns.Count

                                colonna.AppearanceCell.Options.UseForeColor = True
                                colonna.AppearanceCell.Options.UseBackColor = True

                                ' Optional style keys CCS and CCT set the cell background and text
                                ' colors through NT.COLORE.
                                If c.Stile.ContainsKey("CCS") Then
                                    colonna.AppearanceCell.BackColor = MMain.NT.COLORE(c.Stile("CCS"))
                                End If

                                If c.Stile.ContainsKey("CCT") Then
                                    colonna.AppearanceCell.ForeColor = MMain.NT.COLORE(c.Stile("CCT"))
                                End If

                                colonna.AppearanceCell.Options.UseTextOptions = True
                                colonna.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
                                colonna.AppearanceHeader.Options.UseTextOptions = True
                                colonna.AppearanceHeader.TextOptions.VAlignment = VertAlignment.Center
                                colonna.AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center
                                colonna.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap


                                ' Cells are not editable, so a left click opens the column menu
                                ' instead of an editor.
                                colonna.OptionsColumn.AllowEdit = False

                                ' A viewcolumn of 0 hides the column, but it is still added and
                                ' kept in ElencoCampi.
                                If riga_campo.Item("viewcolumn") = 0 Then
                                    colonna.Visible = False
                                End If

                                VistaGriglia.Columns.Add(colonna)

                            End If
                        Next
                    Catch ex As Exception
                        ' The error is only shown, not rethrown, so the grid keeps whatever was
                        ' built before the failure.
                        MMain.FM.VisualizzaErrore(ex.Message)
                    End Try
                    VistaGriglia.EndDataUpdate()

                End If
            End If

        End Set
    End Property


    Private Sub PictureBox3_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseDown
        ' A left click asks Dettaglio for the table menu; a right click opens a CBoxEditaCampo
        ' editor in a drop-down.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.Cella.Dettaglio.CreaMenuTabella(Me)
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim ctsc As New CBoxEditaCampo
            ctsc.Campo = Me
            Dim t As New ToolStripDropDown
            t.BackColor = Color.White
            ' Disposal is deferred with BeginInvoke so the drop-down is not disposed from inside
            ' its own Closed event.
            AddHandler t.Closed, Sub() Me.BeginInvoke(New MethodInvoker(Sub() t.Dispose()))
            ctsc.Contenitore = t
            Dim ctsh As New ToolStripControlHost(ctsc)
            t.Items.Add(ctsh)
            ' Shifting left by the editor's width places its right edge at the pointer.
            ctsc.Contenitore.Show(New Drawing.Point(MousePosition.X - ctsc.Width, MousePosition.Y))
        End If
    End Sub

    ''' <summary>
    ''' Holds the column last left-clicked in the grid, which is handed to the column menu.
    ''' </summary>
    Private ColonnaAttuale As DevExpress.XtraGrid.Columns.GridColumn = Nothing

    Private Sub VistaGriglia_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles VistaGriglia.MouseLeave
        ' Integer.MinValue marks "no row tracked", so the hand cursor is cleared when the mouse
        ' leaves.
        HotTrackRow = Integer.MinValue
    End Sub


    Private Sub VistaGriglia_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles VistaGriglia.MouseMove
        Dim hi As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView).CalcHitInfo(New Point(e.X, e.Y))
        If hi.InRowCell Then
            ' Only a data or preview cell counts; headers and empty space reset tracking.
            HotTrackRow = hi.RowHandle
        Else
            HotTrackRow = Integer.MinValue
        End If
        hi = Nothing
    End Sub

    Private HotTrackRowValue As Integer = Integer.MinValue
    Private Property HotTrackRow() As Integer
        Get
            Return HotTrackRowValue
        End Get
        Set(ByVal Value As Integer)
            ' Work happens only on a real change, and then both the previous row and the new row
            ' are redrawn.
            If HotTrackRowValue <> Value Then
                Dim oldValue As Integer = HotTrackRowValue
                HotTrackRowValue = Value
                VistaGriglia.RefreshRow(oldValue)
                VistaGriglia.RefreshRow(HotTrackRowValue)

                Try
                    ' Non-negative handles are ordinary rows and get the hand cursor; negative
                    ' ones, including MinValue, restore the default. Any cursor error is
                    ' swallowed.
                    If HotTrackRowValue >= 0 Then
                        Griglia.Cursor = System.Windows.Forms.Cursors.Hand
                    Else
                        Griglia.Cursor = System.Windows.Forms.Cursors.Default
                    End If
                Catch ex As Exception
                End Try

            End If
        End Set
    End Property

    Private Sub VistaGriglia_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles VistaGriglia.MouseDown

        Dim hi As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView).CalcHitInfo(New Point(e.X, e.Y))
        If hi.InRowCell Then

            ' Clicks on the filter row are ignored.
            If VistaGriglia.IsFilterRow(hi.RowHandle) Then Exit Sub

            If e.Button = Windows.Forms.MouseButtons.Left Then

                ' The Tag set while the columns were built holds the column's CCampo.
                Dim campo As CDati.CCampo = hi.Column.Tag
                ColonnaAttuale = hi.Column
                Cella.Dettaglio.CreaMenuColonnaTabella(Me, ColonnaAttuale, campo)

            End If

        End If
        hi = Nothing

    End Sub

    Public Sub ApplicaParametri(Parametri As JObject)
        ' Keys AW, HR and CO are required; if one is missing, Item returns Nothing and the call
        ' throws, because no Catch exists here.
        If Parametri.Item("AW").ToObject(Of Integer) = 1 Then
            VistaGriglia.OptionsView.ColumnAutoWidth = True
        Else
            VistaGriglia.OptionsView.ColumnAutoWidth = False
        End If

        VistaGriglia.RowHeight = Parametri.Item("HR").ToObject(Of Integer)

        Dim lista_colonne As JArray = Parametri.Item("CO")

        ' Each entry is matched by NC against a column's NomeCampo; entries with no matching
        ' column are skipped, and matches get VI, W, CT, CS and F.
        For Each colonna_tabella As JObject In lista_colonne
            For Each colonna_vista As DevExpress.XtraGrid.Columns.GridColumn In VistaGriglia.Columns
                If colonna_tabella.Item("NC").ToString = CType(colonna_vista.Tag, CDati.CCampo).NomeCampo Then
                    colonna_vista.VisibleIndex = colonna_tabella.Item("VI").ToObject(Of Integer)
                    colonna_vista.Width = colonna_tabella.Item("W").ToObject(Of Integer)

                    colonna_vista.AppearanceCell.ForeColor = MMain.NT.COLORE(colonna_tabella.Item("CT").ToObject(Of Integer))
                    colonna_vista.AppearanceCell.BackColor = MMain.NT.COLORE(colonna_tabella.Item("CS").ToObject(Of Integer))
                    ' The font comes from the F token through NT.CARATTERE.
                    colonna_vista.AppearanceCell.Font = MMain.NT.CARATTERE(colonna_tabella.Item("F"))

                End If
            Next
        Next

    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        ' The picture-box clicks ask Dettaglio to move this control up (here) or down (below).
        Me.Cella.Dettaglio.SpostaSU(Me)
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Me.Cella.Dettaglio.SpostaGIU(Me)
    End Sub

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Me.TableLayoutPanel1.ColumnStyles(0).Width = MargineControlloW
        ' The outer layout columns and the first and last rows are sized to the shared margin
        ' values.
        Me.TableLayoutPanel1.ColumnStyles(2).Width = MargineControlloW
        Me.TableLayoutPanel1.RowStyles(0).Height = MargineControlloH
        Me.TableLayoutPanel1.RowStyles(3).Height = MargineControlloH

        ' With filtering, grouping and sorting off, the single preview row and the column order
        ' stay as built.
        VistaGriglia.OptionsCustomization.AllowFilter = False
        VistaGriglia.OptionsCustomization.AllowGroup = False
        VistaGriglia.OptionsCustomization.AllowSort = False

    End Sub

End Class
