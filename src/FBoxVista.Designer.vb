<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FBoxVista
    Inherits DevExpress.XtraEditors.XtraForm

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LA = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.HyperlinkLabelControl1 = New DevExpress.XtraEditors.HyperlinkLabelControl()
        Me.HyperlinkLabelControl2 = New DevExpress.XtraEditors.HyperlinkLabelControl()
        Me.HyperlinkLabelControl3 = New DevExpress.XtraEditors.HyperlinkLabelControl()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.ContenitoreTAB = New DevExpress.XtraTab.XtraTabControl()
        Me.TABPrincipale = New DevExpress.XtraTab.XtraTabPage()
        Me.CSchema1 = New Zenrerex.CSezioneMobile()
        Me.LA.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        CType(Me.ContenitoreTAB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContenitoreTAB.SuspendLayout()
        Me.TABPrincipale.SuspendLayout()
        Me.SuspendLayout()
        '
        'LA
        '
        Me.LA.BackColor = System.Drawing.Color.White
        Me.LA.ColumnCount = 1
        Me.LA.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LA.Controls.Add(Me.Panel4, 0, 1)
        Me.LA.Controls.Add(Me.TableLayoutPanel7, 0, 0)
        Me.LA.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LA.Location = New System.Drawing.Point(0, 0)
        Me.LA.Margin = New System.Windows.Forms.Padding(0)
        Me.LA.Name = "LA"
        Me.LA.RowCount = 2
        Me.LA.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LA.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.LA.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.LA.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.LA.Size = New System.Drawing.Size(568, 480)
        Me.LA.TabIndex = 3
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.TableLayoutPanel6)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 448)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(568, 32)
        Me.Panel4.TabIndex = 9
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel6.ColumnCount = 6
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 65.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 65.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 65.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 21.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.HyperlinkLabelControl1, 4, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.HyperlinkLabelControl2, 3, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.HyperlinkLabelControl3, 2, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.Label1, 1, 0)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel6.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 1
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(568, 32)
        Me.TableLayoutPanel6.TabIndex = 0
        '
        'HyperlinkLabelControl1
        '
        Me.HyperlinkLabelControl1.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold)
        Me.HyperlinkLabelControl1.Appearance.LinkColor = System.Drawing.Color.IndianRed
        Me.HyperlinkLabelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.HyperlinkLabelControl1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.HyperlinkLabelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.HyperlinkLabelControl1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.HyperlinkLabelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HyperlinkLabelControl1.Location = New System.Drawing.Point(485, 3)
        Me.HyperlinkLabelControl1.Name = "HyperlinkLabelControl1"
        Me.HyperlinkLabelControl1.Size = New System.Drawing.Size(59, 26)
        Me.HyperlinkLabelControl1.TabIndex = 0
        Me.HyperlinkLabelControl1.Text = "Chiudi"
        '
        'HyperlinkLabelControl2
        '
        Me.HyperlinkLabelControl2.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold)
        Me.HyperlinkLabelControl2.Appearance.LinkColor = System.Drawing.Color.Green
        Me.HyperlinkLabelControl2.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.HyperlinkLabelControl2.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.HyperlinkLabelControl2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.HyperlinkLabelControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HyperlinkLabelControl2.Location = New System.Drawing.Point(420, 3)
        Me.HyperlinkLabelControl2.Name = "HyperlinkLabelControl2"
        Me.HyperlinkLabelControl2.Size = New System.Drawing.Size(59, 26)
        Me.HyperlinkLabelControl2.TabIndex = 1
        Me.HyperlinkLabelControl2.Text = "Azioni"
        Me.HyperlinkLabelControl2.Visible = False
        '
        'HyperlinkLabelControl3
        '
        Me.HyperlinkLabelControl3.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold)
        Me.HyperlinkLabelControl3.Appearance.LinkColor = System.Drawing.Color.RoyalBlue
        Me.HyperlinkLabelControl3.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.HyperlinkLabelControl3.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.HyperlinkLabelControl3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.HyperlinkLabelControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HyperlinkLabelControl3.Location = New System.Drawing.Point(355, 3)
        Me.HyperlinkLabelControl3.Name = "HyperlinkLabelControl3"
        Me.HyperlinkLabelControl3.Size = New System.Drawing.Size(59, 26)
        Me.HyperlinkLabelControl3.TabIndex = 2
        Me.HyperlinkLabelControl3.Text = "Salva"
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(18, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(331, 32)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Pronto"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TableLayoutPanel7
        '
        Me.TableLayoutPanel7.ColumnCount = 1
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel7.Controls.Add(Me.ContenitoreTAB, 0, 0)
        Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel7.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 1
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(568, 448)
        Me.TableLayoutPanel7.TabIndex = 10
        '
        'ContenitoreTAB
        '
        Me.ContenitoreTAB.Appearance.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.ContenitoreTAB.Appearance.Options.UseFont = True
        Me.ContenitoreTAB.AppearancePage.Header.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.ContenitoreTAB.AppearancePage.Header.Options.UseFont = True
        Me.ContenitoreTAB.AppearancePage.PageClient.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ContenitoreTAB.AppearancePage.PageClient.Options.UseBackColor = True
        Me.ContenitoreTAB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContenitoreTAB.Location = New System.Drawing.Point(15, 10)
        Me.ContenitoreTAB.LookAndFeel.UseDefaultLookAndFeel = False
        Me.ContenitoreTAB.Margin = New System.Windows.Forms.Padding(15, 10, 15, 5)
        Me.ContenitoreTAB.Name = "ContenitoreTAB"
        Me.ContenitoreTAB.SelectedTabPage = Me.TABPrincipale
        Me.ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.[False]
        Me.ContenitoreTAB.Size = New System.Drawing.Size(538, 433)
        Me.ContenitoreTAB.TabIndex = 1
        Me.ContenitoreTAB.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.TABPrincipale})
        '
        'TABPrincipale
        '
        Me.TABPrincipale.Appearance.PageClient.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TABPrincipale.Appearance.PageClient.Options.UseBackColor = True
        Me.TABPrincipale.Controls.Add(Me.CSchema1)
        Me.TABPrincipale.Name = "TABPrincipale"
        Me.TABPrincipale.Size = New System.Drawing.Size(532, 427)
        Me.TABPrincipale.Text = "Principale"
        '
        'CSchema1
        '
        Me.CSchema1.Dettaglio = Nothing
        Me.CSchema1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CSchema1.ElencoCampi = Nothing
        Me.CSchema1.Location = New System.Drawing.Point(0, 0)
        Me.CSchema1.Margin = New System.Windows.Forms.Padding(0)
        Me.CSchema1.Name = "CSchema1"
        Me.CSchema1.PaginaTAB = Nothing
        Me.CSchema1.Pannello = ""
        Me.CSchema1.Size = New System.Drawing.Size(532, 427)
        Me.CSchema1.TabIndex = 3
        '
        'FBoxVista
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(568, 480)
        Me.Controls.Add(Me.LA)
        Me.LookAndFeel.SkinName = "Foggy"
        Me.LookAndFeel.UseDefaultLookAndFeel = False
        Me.Name = "FBoxVista"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FBoxVista"
        Me.LA.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel7.ResumeLayout(False)
        CType(Me.ContenitoreTAB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContenitoreTAB.ResumeLayout(False)
        Me.TABPrincipale.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LA As TableLayoutPanel
    Friend WithEvents Panel4 As Panel
    Friend WithEvents TableLayoutPanel6 As TableLayoutPanel
    Friend WithEvents HyperlinkLabelControl1 As DevExpress.XtraEditors.HyperlinkLabelControl
    Friend WithEvents HyperlinkLabelControl2 As DevExpress.XtraEditors.HyperlinkLabelControl
    Friend WithEvents HyperlinkLabelControl3 As DevExpress.XtraEditors.HyperlinkLabelControl
    Friend WithEvents Label1 As Label
    Friend WithEvents TableLayoutPanel7 As TableLayoutPanel
    Friend WithEvents ContenitoreTAB As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents TABPrincipale As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CSchema1 As CSezioneMobile
End Class
