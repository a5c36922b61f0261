' Lets the user edit a list of print formatting rules in a grid. Each rule names a column to test
' and a column to style, a comparison with up to two values, and a font style, text color and
' size. Setting NomeTabella builds the grid columns and an empty DataTable. Setting Valori then
' adds one row per JSON object to that table, so NomeTabella has to be set first. Rule and style
' codes become translated labels, and the combo boxes list the same labels in code order. The OK
' button sets RegoleCorrette before closing, so a caller can tell a confirmed edit from any other
' close.
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Repository
Imports Newtonsoft.Json.Linq
Friend Class FRegoleFormattazioneStampa
    ''' <summary>
    ''' Stays False unless the form is closed through the OK button.
    ''' </summary>
    Public RegoleCorrette As Boolean = False
    Public Property Valori As JArray
        Set(json As JArray)
            _Valori = json
            ' Rows are appended to the table that the NomeTabella setter gave the grid, so that
            ' setter must run first; the table is assigned back once every object is added.
            Dim T As DataTable = CTabella1.TabellaDati
            Dim i As Integer = 0
            For Each JO As JObject In _Valori
                Dim dr As DataRow = T.NewRow
                ' Each row gets a fresh identifier, and ind holds its position in the array: the
                ' third object gets ind 2.
                dr("gguid") = Guid.NewGuid.ToString
                dr("ind") = i
                dr("NN") = False
                dr("CC") = 0

                dr("colonna1") = JO("col1").ToString
                dr("colonna2") = JO("col2").ToString
                ' Codes "0" to "9" become labels in the same order as the rule combo items built
                ' in NomeTabella; any other code leaves regola unset for that row.
                Select Case JO("reg").ToString
                    Case "0"
                        dr("regola") = NT.TR("NOTHINGB")
                    Case "1"
                        dr("regola") = NT.TR("EQUAL")
                    Case "2"
                        dr("regola") = NT.TR("NOTEQUAL")
                    Case "3"
                        dr("regola") = NT.TR("MIN")
                    Case "4"
                        dr("regola") = NT.TR("MINEQUAL")
                    Case "5"
                        dr("regola") = NT.TR("MAX")
                    Case "6"
                        dr("regola") = NT.TR("MAXEQUAL")
                    Case "7"
                        dr("regola") = NT.TR("BETWEEN")
                    Case "8"
                        dr("regola") = NT.TR("NOTBETWEEN")
                    Case "9"
                        dr("regola") = NT.TR("CONTAIN")
                End Select
                dr("valore1") = CStr(JO("val1"))
                dr("valore2") = CStr(JO("val2"))
                ' Normal is written first, so a style code other than 0, 1 or 2 still shows a
                ' normal font.
                dr("stile") = NT.TR("FONTNORMAL")
                Select Case JO("style").ToString
                    Case "0"
                        dr("stile") = NT.TR("FONTNORMAL")
                    Case "1"
                        dr("stile") = NT.TR("FONTBOLD")
                    Case "2"
                        dr("stile") = NT.TR("FONTITALIC")
                End Select
                ' Color and size go through CInt, so both tokens must hold values convertible to
                ' Integer; the color is kept as a number in colore1.
                dr("colore1") = CInt(JO("color"))
                dr("dimensione") = CInt(JO("dim"))

                i += 1
                T.Rows.Add(dr)
            Next

            CTabella1.TabellaDati = T

        End Set
        Get
            Return _Valori
        End Get
    End Property

    Private _Valori As JArray = Nothing

    Private _NomeTabella As String = ""


    Public Property NomeTabella As String
        Set(value As String)
            _NomeTabella = value

            ' T gathers the data columns while the matching grid columns are added, and it reaches
            ' the grid only at the end of the setter.
            Dim T As New DataTable

            MMain.DB.CreaCTabellaDB(NT.Sistema, _NomeTabella)

            CTabella1.VistaGriglia.ColumnPanelRowHeight = 60


            ' With sorting, filtering and column moving off, rows stay in the order they were
            ' added and columns stay in the order they are created here.
            CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
            CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = False


            Dim COL1 As New DataColumn
            COL1.ColumnName = "colonna1"
            COL1.DataType = Type.GetType("System.String")
            T.Columns.Add(COL1)
            ' When the helper returns Nothing, the message held in MMain.Errore is shown and the
            ' setter stops: columns already added stay in the view, and T is never assigned to the
            ' grid.
            Dim c1 As GridColumn = MMain.DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("colonna1", _NomeTabella, CDati.TipoCampo.ElencoCampi), True, MMain.Errore, False)
            If IsNothing(c1) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Property
            End If
            ' Each column styled here gets the same fixed 150-pixel width, mint cell background
            ' and vertically centred, unwrapped header.
            c1.OptionsColumn.FixedWidth = True
            c1.Width = 150
            c1.AppearanceCell.BackColor = Color.MintCream
            c1.AppearanceHeader.Options.UseTextOptions = True
            c1.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            c1.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
            c1.Caption = NT.TR("COLUMNTOCONTROL")

            Dim COL5 As New DataColumn
            COL5.ColumnName = "colonna2"
            COL5.DataType = Type.GetType("System.String")
            T.Columns.Add(COL5)
            c1 = MMain.DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("colonna2", _NomeTabella, CDati.TipoCampo.ElencoCampi), True, MMain.Errore, False)
            If IsNothing(c1) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Property
            End If
            c1.OptionsColumn.FixedWidth = True
            c1.Width = 150
            c1.AppearanceCell.BackColor = Color.MintCream
            c1.AppearanceHeader.Options.UseTextOptions = True
            c1.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            c1.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
            c1.Caption = NT.TR("COLUMNTOAPPLYST")


            Dim COL2 As New DataColumn
            COL2.ColumnName = "regola"
            COL2.DataType = Type.GetType("System.String")
            T.Columns.Add(COL2)

            ' The rule column is created directly and bound to regola by FieldName, with a combo
            ' box editor in place of a field from the named table.
            Dim c2 As New GridColumn
            c2.Caption = NT.TR("RULE")
            c2.FieldName = "regola"
            c2.OptionsColumn.FixedWidth = True
            c2.Width = 150
            ' Using the current column count as VisibleIndex places the column after those already
            ' in the view.
            c2.VisibleIndex = CTabella1.VistaGriglia.Columns.Count

            ' The item order follows rule codes 0 to 9. Only the label text is stored in the row,
            ' never the index.
            Dim sos As New RepositoryItemComboBox
            ' HideTextEditor stops free typing, so an edited cell receives one of the listed
            ' labels.
            sos.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            sos.Items.Add(NT.TR("NOTHINGB"))
            sos.Items.Add(NT.TR("EQUAL"))
            sos.Items.Add(NT.TR("NOTEQUAL"))
            sos.Items.Add(NT.TR("MIN"))
            sos.Items.Add(NT.TR("MINEQUAL"))
            sos.Items.Add(NT.TR("MAX"))
            sos.Items.Add(NT.TR("MAXEQUAL"))
            sos.Items.Add(NT.TR("BETWEEN"))
            sos.Items.Add(NT.TR("NOTBETWEEN"))
            sos.Items.Add(NT.TR("CONTAIN"))

            ' The repository item is registered with the grid control and then assigned to the
            ' column as its editor.
            CTabella1.Griglia.RepositoryItems.Add(sos)
            c2.ColumnEdit = sos

            CTabella1.VistaGriglia.Columns.Add(c2)

            Dim COL3 As New DataColumn
            COL3.ColumnName = "valore1"
            COL3.DataType = Type.GetType("System.String")
            T.Columns.Add(COL3)
            Dim c3 As GridColumn = MMain.DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("valore1", _NomeTabella, CDati.TipoCampo.Testo), True, MMain.Errore, True)
            If IsNothing(c3) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Property
            End If
            c3.OptionsColumn.FixedWidth = True
            c3.Width = 150
            c3.AppearanceCell.BackColor = Color.MintCream
            c3.AppearanceHeader.Options.UseTextOptions = True
            c3.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            c3.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
            c3.Caption = NT.TR("VALUE1")

            Dim COL6 As New DataColumn
            COL6.ColumnName = "valore2"
            COL6.DataType = Type.GetType("System.String")
            T.Columns.Add(COL6)
            c3 = MMain.DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("valore2", _NomeTabella, CDati.TipoCampo.Testo), True, MMain.Errore, True)
            If IsNothing(c3) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Property
            End If
            c3.OptionsColumn.FixedWidth = True
            c3.Width = 150
            c3.AppearanceCell.BackColor = Color.MintCream
            c3.AppearanceHeader.Options.UseTextOptions = True
            c3.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            c3.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
            c3.Caption = NT.TR("VALUE2")


            Dim COL4 As New DataColumn
            COL4.ColumnName = "stile"
            COL4.DataType = Type.GetType("System.String")
            T.Columns.Add(COL4)

            Dim c4 As New GridColumn
            c4.Caption = NT.TR("FONTSTYLE")
            c4.FieldName = "stile"
            c4.OptionsColumn.FixedWidth = True
            c4.Width = 150
            c4.VisibleIndex = CTabella1.VistaGriglia.Columns.Count

            ' Items follow style codes 0, 1 and 2, the same order the Valori setter maps.
            Dim sos2 As New RepositoryItemComboBox
            sos2.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            sos2.Items.Add(NT.TR("FONTNORMAL"))
            sos2.Items.Add(NT.TR("FONTBOLD"))
            sos2.Items.Add(NT.TR("FONTITALIC"))

            CTabella1.Griglia.RepositoryItems.Add(sos2)
            c4.ColumnEdit = sos2

            CTabella1.VistaGriglia.Columns.Add(c4)

            Dim COL44 As New DataColumn
            COL44.ColumnName = "colore1"
            COL44.DataType = Type.GetType("System.Int32")
            T.Columns.Add(COL44)
            ' This call uses the CCampo overload that supplies its own caption, width and colors,
            ' so no caption or width is set afterwards, and its result is not checked.
            c3 = MMain.DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Colore, "colore1", NT.TR("TEXTCOLOR"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, MMain.Errore, True)

            Dim COL7 As New DataColumn
            COL7.ColumnName = "dimensione"
            COL7.DataType = Type.GetType("System.Int32")
            T.Columns.Add(COL7)
            c3 = MMain.DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("dimensione", _NomeTabella, CDati.TipoCampo.NumeroIntero), True, MMain.Errore, True)
            If IsNothing(c3) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Property
            End If
            c3.OptionsColumn.FixedWidth = True
            c3.Width = 150
            c3.AppearanceCell.BackColor = Color.MintCream
            c3.AppearanceHeader.Options.UseTextOptions = True
            c3.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            c3.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
            c3.Caption = NT.TR("DIMTEXT")


            ' Reached only when every checked column was created, so the grid gets a table with
            ' all eight data columns.
            CTabella1.TabellaDati = T
        End Set
        Get
            Return _NomeTabella
        End Get
    End Property

    ''' <summary>
    ''' Prepares the table control before any property is set. It shows the settings buttons, hides
    ''' the table and up/down buttons, and turns off focused cell and row highlighting. The skin,
    ''' background colors and captions come from application-wide settings.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        CTabella1.VisualizzaBottoniSettaggi = True
        CTabella1.VisualizzaBottoneTabella = False


        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedCell = False
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedRow = False

        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Su) = False
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Giu) = False

        Me.LookAndFeel.SkinName = MMain.SkinFinestra

        Me.BackColor = NT.ColoreSfondo
        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        TableLayoutPanel2.BackColor = NT.ColoreSfondo
        CTabella1.Sfondo = NT.ColoreSfondo

        Me.Text = NT.TR("FORMATRULES")


        SimpleButton4.Text = NT.TR("OK")

    End Sub

    ''' <summary>
    ''' Marks the rules as confirmed and closes; the edited rows remain in the grid's data table.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        RegoleCorrette = True
        Me.Close()
    End Sub
End Class
