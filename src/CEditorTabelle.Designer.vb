<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CEditorTabelle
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
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CEditorTabelle))
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.CTabella2 = New Zenrerex.CTabella()
        Me.XtraTabPage2 = New DevExpress.XtraTab.XtraTabPage()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl1.SuspendLayout()
        Me.XtraTabPage1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'XtraTabControl1
        '
        Me.XtraTabControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.XtraTabControl1.BorderStylePage = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.XtraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraTabControl1.Location = New System.Drawing.Point(0, 0)
        Me.XtraTabControl1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.XtraTabControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.XtraTabControl1.Margin = New System.Windows.Forms.Padding(0)
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.XtraTabPage1
        Me.XtraTabControl1.Size = New System.Drawing.Size(875, 541)
        Me.XtraTabControl1.TabIndex = 3
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage1, Me.XtraTabPage2})
        '
        'XtraTabPage1
        '
        Me.XtraTabPage1.Controls.Add(Me.TableLayoutPanel1)
        Me.XtraTabPage1.Name = "XtraTabPage1"
        Me.XtraTabPage1.Size = New System.Drawing.Size(875, 519)
        Me.XtraTabPage1.Text = "XtraTabPage1"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.PanelControl1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CTabella2, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(875, 519)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.Label1)
        Me.PanelControl1.Controls.Add(Me.PictureBox1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(15, 449)
        Me.PanelControl1.LookAndFeel.SkinName = "Foggy"
        Me.PanelControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.PanelControl1.Margin = New System.Windows.Forms.Padding(15, 0, 15, 15)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(845, 55)
        Me.PanelControl1.TabIndex = 13
        '
        'Label1
        '
        Me.Label1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.Label1.Location = New System.Drawing.Point(59, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(781, 45)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Attenzione! Cambiando i valori dei parametri della categoira utente verranno vari" & _
    "ati anche i dati e le operazioni eseguibili da questo sfigato. Controlla sempre " & _
    "cosa cambia"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(10, 5)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(43, 45)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'CTabella2
        '
        Me.CTabella2.AltezzaControllo = -1
        Me.CTabella2.AnchorC = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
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
        Me.CTabella2.Dettaglio = Nothing
        Me.CTabella2.DisattivaSelezione = False
        Me.CTabella2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CTabella2.DockC = System.Windows.Forms.DockStyle.Fill
        Me.CTabella2.Editabile = True
        Me.CTabella2.Etichetta = ""
        Me.CTabella2.EvidenziaSelezione = False
        Me.CTabella2.FontCampo = Nothing
        Me.CTabella2.FontEtichetta = Nothing
        Me.CTabella2.HeightC = 429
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
        Me.CTabella2.Size = New System.Drawing.Size(855, 429)
        Me.CTabella2.TabellaDati = Nothing
        Me.CTabella2.TabellaDB = Nothing
        Me.CTabella2.TabIndex = 0
        Me.CTabella2.TopC = 10
        Me.CTabella2.VisibleC = True
        Me.CTabella2.Visualizzabile = True
        Me.CTabella2.VisualizzaBottoneGuida = False
        Me.CTabella2.VisualizzaBottoneTabella = True
        Me.CTabella2.VisualizzaBottoneVideo = False
        Me.CTabella2.VisualizzaBottoni = True
        Me.CTabella2.VisualizzaBottoniSettaggi = True
        Me.CTabella2.WidthC = 855
        '
        'XtraTabPage2
        '
        Me.XtraTabPage2.Name = "XtraTabPage2"
        Me.XtraTabPage2.Size = New System.Drawing.Size(875, 519)
        Me.XtraTabPage2.Text = "XtraTabPage2"
        '
        'CEditorTabelle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.XtraTabControl1)
        Me.Name = "CEditorTabelle"
        Me.Size = New System.Drawing.Size(875, 541)
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.XtraTabPage1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CTabella2 As Zenrerex.CTabella
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents Label1 As Label
    Friend WithEvents PictureBox1 As PictureBox
End Class
