<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CReportBase
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata esclusivamente in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CReportBase))
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.ChartControl1 = New DevExpress.XtraCharts.ChartControl()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.VGridControl2 = New DevExpress.XtraVerticalGrid.VGridControl()
        Me.CTabella1 = New Zenrerex.CTabella()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        CType(Me.ChartControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.VGridControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel4, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel1, 0, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(850, 517)
        Me.TableLayoutPanel3.TabIndex = 1
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.ChartControl1, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.CTabella1, 0, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(300, 0)
        Me.TableLayoutPanel4.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 2
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(550, 517)
        Me.TableLayoutPanel4.TabIndex = 0
        '
        'ChartControl1
        '
        Me.ChartControl1.AppearanceNameSerializable = "Light"
        Me.ChartControl1.BorderOptions.Color = System.Drawing.Color.Silver
        Me.ChartControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChartControl1.Location = New System.Drawing.Point(5, 273)
        Me.ChartControl1.LookAndFeel.SkinName = "Foggy"
        Me.ChartControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.ChartControl1.Margin = New System.Windows.Forms.Padding(5, 15, 5, 0)
        Me.ChartControl1.Name = "ChartControl1"
        Me.ChartControl1.PaletteName = "Default"
        Me.ChartControl1.SeriesSerializable = New DevExpress.XtraCharts.Series(-1) {}
        Me.ChartControl1.Size = New System.Drawing.Size(540, 244)
        Me.ChartControl1.TabIndex = 1
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.VGridControl2, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(300, 517)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'VGridControl2
        '
        Me.VGridControl2.Appearance.BandBorder.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.BandBorder.Options.UseFont = True
        Me.VGridControl2.Appearance.Category.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.Category.Options.UseFont = True
        Me.VGridControl2.Appearance.CategoryExpandButton.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.CategoryExpandButton.Options.UseFont = True
        Me.VGridControl2.Appearance.DisabledRecordValue.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.DisabledRecordValue.Options.UseFont = True
        Me.VGridControl2.Appearance.DisabledRow.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.DisabledRow.Options.UseFont = True
        Me.VGridControl2.Appearance.Empty.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.Empty.Options.UseFont = True
        Me.VGridControl2.Appearance.ExpandButton.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.ExpandButton.Options.UseFont = True
        Me.VGridControl2.Appearance.FixedLine.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.FixedLine.Options.UseFont = True
        Me.VGridControl2.Appearance.FocusedCell.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.FocusedCell.Options.UseFont = True
        Me.VGridControl2.Appearance.FocusedRecord.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.FocusedRecord.Options.UseFont = True
        Me.VGridControl2.Appearance.FocusedRow.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.FocusedRow.Options.UseFont = True
        Me.VGridControl2.Appearance.HideSelectionRow.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.HideSelectionRow.Options.UseFont = True
        Me.VGridControl2.Appearance.HorzLine.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.HorzLine.Options.UseFont = True
        Me.VGridControl2.Appearance.ModifiedRecordValue.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.ModifiedRecordValue.Options.UseFont = True
        Me.VGridControl2.Appearance.ModifiedRow.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.ModifiedRow.Options.UseFont = True
        Me.VGridControl2.Appearance.PressedRow.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.PressedRow.Options.UseFont = True
        Me.VGridControl2.Appearance.ReadOnlyRecordValue.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.ReadOnlyRecordValue.Options.UseFont = True
        Me.VGridControl2.Appearance.ReadOnlyRow.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.ReadOnlyRow.Options.UseFont = True
        Me.VGridControl2.Appearance.RecordValue.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.RecordValue.Options.UseFont = True
        Me.VGridControl2.Appearance.RowHeaderPanel.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.RowHeaderPanel.Options.UseFont = True
        Me.VGridControl2.Appearance.VertLine.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.VertLine.Options.UseFont = True
        Me.VGridControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VGridControl2.LayoutStyle = DevExpress.XtraVerticalGrid.LayoutViewStyle.SingleRecordView
        Me.VGridControl2.Location = New System.Drawing.Point(0, 0)
        Me.VGridControl2.LookAndFeel.SkinName = "Foggy"
        Me.VGridControl2.LookAndFeel.UseDefaultLookAndFeel = False
        Me.VGridControl2.Margin = New System.Windows.Forms.Padding(0, 0, 15, 0)
        Me.VGridControl2.Name = "VGridControl2"
        Me.VGridControl2.Size = New System.Drawing.Size(285, 517)
        Me.VGridControl2.TabIndex = 10
        '
        'CTabella1
        '
        Me.CTabella1.AltezzaControllo = -1
        Me.CTabella1.AnchorC = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CTabella1.BackColor = System.Drawing.Color.White
        Me.CTabella1.Bloccato = False
        Me.CTabella1.Campo = Nothing
        Me.CTabella1.Cella = Nothing
        Me.CTabella1.Chiave = ""
        Me.CTabella1.ChiaviEspressioni = CType(resources.GetObject("CTabella1.ChiaviEspressioni"), System.Collections.Generic.Dictionary(Of String, Object))
        Me.CTabella1.ChiaviTrigger = CType(resources.GetObject("CTabella1.ChiaviTrigger"), System.Collections.Generic.Dictionary(Of String, Object))
        Me.CTabella1.ColonneBloccate = False
        Me.CTabella1.ColoreBordo = System.Drawing.Color.Silver
        Me.CTabella1.ColoreCampo = System.Drawing.Color.Empty
        Me.CTabella1.ColoreEtichetta = System.Drawing.Color.Empty
        Me.CTabella1.ColoreSfondoCampo = System.Drawing.Color.Empty
        Me.CTabella1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CTabella1.DockC = System.Windows.Forms.DockStyle.Fill
        Me.CTabella1.Editabile = True
        Me.CTabella1.Etichetta = ""
        Me.CTabella1.EvidenziaSelezione = False
        Me.CTabella1.FontCampo = Nothing
        Me.CTabella1.FontEtichetta = Nothing
        Me.CTabella1.HeightC = 258
        Me.CTabella1.LeftC = 0
        Me.CTabella1.Location = New System.Drawing.Point(0, 0)
        Me.CTabella1.Margin = New System.Windows.Forms.Padding(0)
        Me.CTabella1.Margini = New System.Windows.Forms.Padding(0)
        Me.CTabella1.Name = "CTabella1"
        Me.CTabella1.NomeTabella = ""
        Me.CTabella1.Obbligatorio = False
        Me.CTabella1.SelezioneMultipla = False
        Me.CTabella1.Size = New System.Drawing.Size(550, 258)
        Me.CTabella1.TabellaDati = Nothing
        Me.CTabella1.TabellaDB = Nothing
        Me.CTabella1.TabIndex = 0
        Me.CTabella1.TopC = 0
        Me.CTabella1.VisibleC = True
        Me.CTabella1.Visualizzabile = True
        Me.CTabella1.VisualizzaBottoni = True
        Me.CTabella1.VisualizzaBottoniSettaggi = True
        Me.CTabella1.WidthC = 550
        '
        'CReportBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel3)
        Me.Name = "CReportBase"
        Me.Size = New System.Drawing.Size(850, 517)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        CType(Me.ChartControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.VGridControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents VGridControl2 As DevExpress.XtraVerticalGrid.VGridControl
    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents CTabella1 As CTabella
    Friend WithEvents ChartControl1 As DevExpress.XtraCharts.ChartControl
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
End Class
