<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CEditorCampi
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CEditorCampi))
        Me.CTabella3 = New Zenrerex.CTabella()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CTabella3
        '
        Me.CTabella3.AltezzaControllo = -1
        Me.CTabella3.AnchorC = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CTabella3.BackColor = System.Drawing.Color.White
        Me.CTabella3.Bloccato = False
        Me.CTabella3.Campo = Nothing
        Me.CTabella3.Cella = Nothing
        Me.CTabella3.Chiave = ""
        Me.CTabella3.ChiaviEspressioni = CType(resources.GetObject("CTabella3.ChiaviEspressioni"), System.Collections.Generic.Dictionary(Of String, Object))
        Me.CTabella3.ChiaviTrigger = CType(resources.GetObject("CTabella3.ChiaviTrigger"), System.Collections.Generic.Dictionary(Of String, Object))
        Me.CTabella3.ColonneBloccate = False
        Me.CTabella3.ColoreBordo = System.Drawing.Color.Empty
        Me.CTabella3.ColoreCampo = System.Drawing.Color.Empty
        Me.CTabella3.ColoreEtichetta = System.Drawing.Color.Empty
        Me.CTabella3.ColoreSfondoCampo = System.Drawing.Color.Empty
        Me.CTabella3.ContenitoreScroll = Nothing
        Me.CTabella3.Dettaglio = Nothing
        Me.CTabella3.DisattivaSelezione = False
        Me.CTabella3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CTabella3.DockC = System.Windows.Forms.DockStyle.Fill
        Me.CTabella3.Editabile = True
        Me.CTabella3.Etichetta = ""
        Me.CTabella3.EvidenziaSelezione = False
        Me.CTabella3.FontCampo = Nothing
        Me.CTabella3.FontEtichetta = Nothing
        Me.CTabella3.HeightC = 402
        Me.CTabella3.LeftC = 0
        Me.CTabella3.Location = New System.Drawing.Point(0, 0)
        Me.CTabella3.Margin = New System.Windows.Forms.Padding(0)
        Me.CTabella3.Margini = New System.Windows.Forms.Padding(0)
        Me.CTabella3.MODATT = False
        Me.CTabella3.Name = "CTabella3"
        Me.CTabella3.NomeTabella = ""
        Me.CTabella3.Obbligatorio = False
        Me.CTabella3.PaginaTab = Nothing
        Me.CTabella3.SelezioneMultipla = False
        Me.CTabella3.Size = New System.Drawing.Size(763, 402)
        Me.CTabella3.TabellaDati = Nothing
        Me.CTabella3.TabellaDB = Nothing
        Me.CTabella3.TabIndex = 3
        Me.CTabella3.TopC = 0
        Me.CTabella3.VisibleC = True
        Me.CTabella3.Visualizzabile = True
        Me.CTabella3.VisualizzaBottoneGuida = False
        Me.CTabella3.VisualizzaBottoneTabella = True
        Me.CTabella3.VisualizzaBottoneVideo = False
        Me.CTabella3.VisualizzaBottoni = True
        Me.CTabella3.VisualizzaBottoniSettaggi = False
        Me.CTabella3.WidthC = 763
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.PanelControl1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CTabella3, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(763, 472)
        Me.TableLayoutPanel1.TabIndex = 4
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.Label1)
        Me.PanelControl1.Controls.Add(Me.PictureBox1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(5, 412)
        Me.PanelControl1.LookAndFeel.SkinName = "Foggy"
        Me.PanelControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.PanelControl1.Margin = New System.Windows.Forms.Padding(5, 10, 5, 5)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(753, 55)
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
        Me.Label1.Size = New System.Drawing.Size(689, 45)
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
        'CEditorCampi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Silver
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "CEditorCampi"
        Me.Size = New System.Drawing.Size(763, 472)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CTabella3 As CTabella
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
