<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FEsportaTabella
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FEsportaTabella))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.SimpleButton4 = New DevExpress.XtraEditors.SimpleButton()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.CTabella1 = New CTabella()
        Me.CTabella3 = New CTabella()
        Me.CTabella2 = New CTabella()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 54.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(897, 546)
        Me.TableLayoutPanel1.TabIndex = 10
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.SimpleButton4, 1, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 492)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(897, 54)
        Me.TableLayoutPanel3.TabIndex = 6
        '
        'SimpleButton4
        '
        Me.SimpleButton4.AllowFocus = False
        Me.SimpleButton4.Appearance.BackColor = System.Drawing.Color.SteelBlue
        Me.SimpleButton4.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.SimpleButton4.Appearance.ForeColor = System.Drawing.Color.White
        Me.SimpleButton4.Appearance.Options.UseBackColor = True
        Me.SimpleButton4.Appearance.Options.UseFont = True
        Me.SimpleButton4.Appearance.Options.UseForeColor = True
        Me.SimpleButton4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleButton4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton4.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleRight
        Me.SimpleButton4.Location = New System.Drawing.Point(712, 7)
        Me.SimpleButton4.LookAndFeel.SkinName = "Foggy"
        Me.SimpleButton4.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.SimpleButton4.LookAndFeel.UseDefaultLookAndFeel = False
        Me.SimpleButton4.Margin = New System.Windows.Forms.Padding(15, 7, 15, 15)
        Me.SimpleButton4.Name = "SimpleButton4"
        Me.SimpleButton4.Size = New System.Drawing.Size(170, 32)
        Me.SimpleButton4.TabIndex = 7
        Me.SimpleButton4.Text = "OK"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.CTabella1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel4, 1, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(897, 492)
        Me.TableLayoutPanel2.TabIndex = 7
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.CTabella3, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.CTabella2, 0, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(448, 0)
        Me.TableLayoutPanel4.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 2
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 230.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(449, 492)
        Me.TableLayoutPanel4.TabIndex = 1
        '
        'CTabella1
        '
        Me.CTabella1.AltezzaControllo = -1
        Me.CTabella1.AnchorC = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)), System.Windows.Forms.AnchorStyles)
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
        Me.CTabella1.ContenitoreScroll = Nothing
        Me.CTabella1.DisattivaSelezione = False
        Me.CTabella1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CTabella1.DockC = System.Windows.Forms.DockStyle.Fill
        Me.CTabella1.Editabile = True
        Me.CTabella1.Etichetta = ""
        Me.CTabella1.EvidenziaSelezione = False
        Me.CTabella1.FontCampo = Nothing
        Me.CTabella1.FontEtichetta = Nothing
        Me.CTabella1.HeightC = 472
        Me.CTabella1.LeftC = 10
        Me.CTabella1.Location = New System.Drawing.Point(10, 10)
        Me.CTabella1.Margin = New System.Windows.Forms.Padding(10)
        Me.CTabella1.Margini = New System.Windows.Forms.Padding(10)
        Me.CTabella1.MODATT = False
        Me.CTabella1.Name = "CTabella1"
        Me.CTabella1.NomeTabella = ""
        Me.CTabella1.Obbligatorio = False
        Me.CTabella1.PaginaTab = Nothing
        Me.CTabella1.SelezioneMultipla = False
        Me.CTabella1.Size = New System.Drawing.Size(428, 472)
        Me.CTabella1.TabellaDati = Nothing
        Me.CTabella1.TabellaDB = Nothing
        Me.CTabella1.TabIndex = 0
        Me.CTabella1.TopC = 10
        Me.CTabella1.VisibleC = True
        Me.CTabella1.Visualizzabile = True
        Me.CTabella1.VisualizzaBottoneGuida = False
        Me.CTabella1.VisualizzaBottoneTabella = True
        Me.CTabella1.VisualizzaBottoneVideo = False
        Me.CTabella1.VisualizzaBottoni = True
        Me.CTabella1.VisualizzaBottoniSettaggi = True
        Me.CTabella1.WidthC = 428
        '
        'CTabella3
        '
        Me.CTabella3.AltezzaControllo = -1
        Me.CTabella3.AnchorC = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)), System.Windows.Forms.AnchorStyles)
        Me.CTabella3.BackColor = System.Drawing.Color.White
        Me.CTabella3.Bloccato = False
        Me.CTabella3.Campo = Nothing
        Me.CTabella3.Cella = Nothing
        Me.CTabella3.Chiave = ""
        Me.CTabella3.ChiaviEspressioni = CType(resources.GetObject("CTabella3.ChiaviEspressioni"), System.Collections.Generic.Dictionary(Of String, Object))
        Me.CTabella3.ChiaviTrigger = CType(resources.GetObject("CTabella3.ChiaviTrigger"), System.Collections.Generic.Dictionary(Of String, Object))
        Me.CTabella3.ColonneBloccate = False
        Me.CTabella3.ColoreBordo = System.Drawing.Color.Silver
        Me.CTabella3.ColoreCampo = System.Drawing.Color.Empty
        Me.CTabella3.ColoreEtichetta = System.Drawing.Color.Empty
        Me.CTabella3.ColoreSfondoCampo = System.Drawing.Color.Empty
        Me.CTabella3.ContenitoreScroll = Nothing
        Me.CTabella3.DisattivaSelezione = False
        Me.CTabella3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CTabella3.DockC = System.Windows.Forms.DockStyle.Fill
        Me.CTabella3.Editabile = True
        Me.CTabella3.Etichetta = ""
        Me.CTabella3.EvidenziaSelezione = False
        Me.CTabella3.FontCampo = Nothing
        Me.CTabella3.FontEtichetta = Nothing
        Me.CTabella3.HeightC = 210
        Me.CTabella3.LeftC = 10
        Me.CTabella3.Location = New System.Drawing.Point(10, 272)
        Me.CTabella3.Margin = New System.Windows.Forms.Padding(10)
        Me.CTabella3.Margini = New System.Windows.Forms.Padding(10)
        Me.CTabella3.MODATT = False
        Me.CTabella3.Name = "CTabella3"
        Me.CTabella3.NomeTabella = ""
        Me.CTabella3.Obbligatorio = False
        Me.CTabella3.PaginaTab = Nothing
        Me.CTabella3.SelezioneMultipla = False
        Me.CTabella3.Size = New System.Drawing.Size(429, 210)
        Me.CTabella3.TabellaDati = Nothing
        Me.CTabella3.TabellaDB = Nothing
        Me.CTabella3.TabIndex = 2
        Me.CTabella3.TopC = 272
        Me.CTabella3.VisibleC = True
        Me.CTabella3.Visualizzabile = True
        Me.CTabella3.VisualizzaBottoneGuida = False
        Me.CTabella3.VisualizzaBottoneTabella = True
        Me.CTabella3.VisualizzaBottoneVideo = False
        Me.CTabella3.VisualizzaBottoni = True
        Me.CTabella3.VisualizzaBottoniSettaggi = True
        Me.CTabella3.WidthC = 429
        '
        'CTabella2
        '
        Me.CTabella2.AltezzaControllo = -1
        Me.CTabella2.AnchorC = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)), System.Windows.Forms.AnchorStyles)
        Me.CTabella2.BackColor = System.Drawing.Color.White
        Me.CTabella2.Bloccato = False
        Me.CTabella2.Campo = Nothing
        Me.CTabella2.Cella = Nothing
        Me.CTabella2.Chiave = ""
        Me.CTabella2.ChiaviEspressioni = CType(resources.GetObject("CTabella2.ChiaviEspressioni"), System.Collections.Generic.Dictionary(Of String, Object))
        Me.CTabella2.ChiaviTrigger = CType(resources.GetObject("CTabella2.ChiaviTrigger"), System.Collections.Generic.Dictionary(Of String, Object))
        Me.CTabella2.ColonneBloccate = False
        Me.CTabella2.ColoreBordo = System.Drawing.Color.Silver
        Me.CTabella2.ColoreCampo = System.Drawing.Color.Empty
        Me.CTabella2.ColoreEtichetta = System.Drawing.Color.Empty
        Me.CTabella2.ColoreSfondoCampo = System.Drawing.Color.Empty
        Me.CTabella2.ContenitoreScroll = Nothing
        Me.CTabella2.DisattivaSelezione = False
        Me.CTabella2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CTabella2.DockC = System.Windows.Forms.DockStyle.Fill
        Me.CTabella2.Editabile = True
        Me.CTabella2.Etichetta = ""
        Me.CTabella2.EvidenziaSelezione = False
        Me.CTabella2.FontCampo = Nothing
        Me.CTabella2.FontEtichetta = Nothing
        Me.CTabella2.HeightC = 242
        Me.CTabella2.LeftC = 10
        Me.CTabella2.Location = New System.Drawing.Point(10, 10)
        Me.CTabella2.Margin = New System.Windows.Forms.Padding(10)
        Me.CTabella2.Margini = New System.Windows.Forms.Padding(10)
        Me.CTabella2.MODATT = False
        Me.CTabella2.Name = "CTabella2"
        Me.CTabella2.NomeTabella = ""
        Me.CTabella2.Obbligatorio = False
        Me.CTabella2.PaginaTab = Nothing
        Me.CTabella2.SelezioneMultipla = False
        Me.CTabella2.Size = New System.Drawing.Size(429, 242)
        Me.CTabella2.TabellaDati = Nothing
        Me.CTabella2.TabellaDB = Nothing
        Me.CTabella2.TabIndex = 1
        Me.CTabella2.TopC = 10
        Me.CTabella2.VisibleC = True
        Me.CTabella2.Visualizzabile = True
        Me.CTabella2.VisualizzaBottoneGuida = False
        Me.CTabella2.VisualizzaBottoneTabella = True
        Me.CTabella2.VisualizzaBottoneVideo = False
        Me.CTabella2.VisualizzaBottoni = True
        Me.CTabella2.VisualizzaBottoniSettaggi = True
        Me.CTabella2.WidthC = 429
        '
        'FEsportaTabella
        '
        Me.Appearance.BackColor = System.Drawing.Color.White
        Me.Appearance.Options.UseBackColor = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(897, 546)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.LookAndFeel.SkinName = "Foggy"
        Me.LookAndFeel.UseDefaultLookAndFeel = False
        Me.Name = "FEsportaTabella"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FEsportaTabella"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents SimpleButton4 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents CTabella1 As CTabella
    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents CTabella2 As CTabella
    Friend WithEvents CTabella3 As CTabella
End Class
