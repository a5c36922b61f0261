' A user control that lays out a detail screen. The window has a 60-pixel blue header holding a
' title label and three right-anchored buttons. Below it is a tab control. The tab control's
' single "Principale" page stacks section controls in fixed 30-pixel top and bottom rows around a
' middle row that stretches.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class CEDettaglioMobile
    Inherits System.Windows.Forms.UserControl

    Private _TabellaDB As CDati.CTabellaDB

    Private _PaginaTAB As DevExpress.XtraTab.XtraTabPage
    Private _TABPrecedente As DevExpress.XtraTab.XtraTabPage

    Public Contenitore As FContenitore

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' InitializeComponent never assigns components, so it stays Nothing here unless other
            ' code sets it; the check keeps Dispose from failing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In Finally so the base control is still disposed if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SimpleButton4 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton2 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ContenitoreTAB = New DevExpress.XtraTab.XtraTabControl()
        Me.TABPrincipale = New DevExpress.XtraTab.XtraTabPage()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.CeSchemaMobile1 = New Zenrerex.CESezioneMobile()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.CeSchemaMobile2 = New Zenrerex.CESezioneMobile()
        Me.CeSchemaMobile3 = New Zenrerex.CESezioneMobile()
        Me.CeSchemaMobile4 = New Zenrerex.CESezioneMobile()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.ContenitoreTAB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContenitoreTAB.SuspendLayout()
        Me.TABPrincipale.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.SteelBlue
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ContenitoreTAB, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(762, 509)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.SteelBlue
        Me.Panel1.Controls.Add(Me.SimpleButton4)
        Me.Panel1.Controls.Add(Me.SimpleButton2)
        Me.Panel1.Controls.Add(Me.SimpleButton1)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(762, 60)
        Me.Panel1.TabIndex = 0
        '
        'SimpleButton4
        '
        Me.SimpleButton4.AllowFocus = False
        Me.SimpleButton4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SimpleButton4.Appearance.BackColor = System.Drawing.Color.White
        Me.SimpleButton4.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold)
        Me.SimpleButton4.Appearance.ForeColor = System.Drawing.Color.DodgerBlue
        Me.SimpleButton4.Appearance.Options.UseBackColor = True
        Me.SimpleButton4.Appearance.Options.UseFont = True
        Me.SimpleButton4.Appearance.Options.UseForeColor = True
        Me.SimpleButton4.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.SimpleButton4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleButton4.ImageLocation = DevExpress.XtraEditors.ImageLocation.TopRight
        Me.SimpleButton4.Location = New System.Drawing.Point(476, 18)
        Me.SimpleButton4.LookAndFeel.SkinName = "Foggy"
        Me.SimpleButton4.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.SimpleButton4.LookAndFeel.UseDefaultLookAndFeel = False
        Me.SimpleButton4.Name = "SimpleButton4"
        Me.SimpleButton4.Size = New System.Drawing.Size(85, 32)
        Me.SimpleButton4.TabIndex = 5
        Me.SimpleButton4.Text = "Salva"
        '
        'SimpleButton2
        '
        Me.SimpleButton2.AllowFocus = False
        Me.SimpleButton2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SimpleButton2.Appearance.BackColor = System.Drawing.Color.White
        Me.SimpleButton2.Appearance.BorderColor = System.Drawing.Color.IndianRed
        Me.SimpleButton2.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold)
        Me.SimpleButton2.Appearance.ForeColor = System.Drawing.Color.IndianRed
        Me.SimpleButton2.Appearance.Options.UseBackColor = True
        Me.SimpleButton2.Appearance.Options.UseBorderColor = True
        Me.SimpleButton2.Appearance.Options.UseFont = True
        Me.SimpleButton2.Appearance.Options.UseForeColor = True
        Me.SimpleButton2.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.SimpleButton2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleButton2.ImageLocation = DevExpress.XtraEditors.ImageLocation.TopRight
        Me.SimpleButton2.Location = New System.Drawing.Point(661, 18)
        Me.SimpleButton2.LookAndFeel.SkinName = "Foggy"
        Me.SimpleButton2.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.SimpleButton2.LookAndFeel.UseDefaultLookAndFeel = False
        Me.SimpleButton2.Name = "SimpleButton2"
        Me.SimpleButton2.Size = New System.Drawing.Size(85, 32)
        Me.SimpleButton2.TabIndex = 3
        Me.SimpleButton2.Text = "Chiudi"
        '
        'SimpleButton1
        '
        Me.SimpleButton1.AllowFocus = False
        Me.SimpleButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SimpleButton1.Appearance.BackColor = System.Drawing.Color.White
        Me.SimpleButton1.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold)
        Me.SimpleButton1.Appearance.ForeColor = System.Drawing.Color.Teal
        Me.SimpleButton1.Appearance.Options.UseBackColor = True
        Me.SimpleButton1.Appearance.Options.UseFont = True
        Me.SimpleButton1.Appearance.Options.UseForeColor = True
        Me.SimpleButton1.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.SimpleButton1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleButton1.ImageLocation = DevExpress.XtraEditors.ImageLocation.TopRight
        Me.SimpleButton1.Location = New System.Drawing.Point(567, 18)
        Me.SimpleButton1.LookAndFeel.SkinName = "Foggy"
        Me.SimpleButton1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.SimpleButton1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(88, 32)
        Me.SimpleButton1.TabIndex = 2
        Me.SimpleButton1.Text = "Azioni"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Calibri", 22.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(13, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 37)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ContenitoreTAB
        '
        Me.ContenitoreTAB.Appearance.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.ContenitoreTAB.Appearance.Options.UseFont = True
        Me.ContenitoreTAB.AppearancePage.Header.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.ContenitoreTAB.AppearancePage.Header.Options.UseFont = True
        Me.ContenitoreTAB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContenitoreTAB.Location = New System.Drawing.Point(15, 70)
        Me.ContenitoreTAB.LookAndFeel.UseDefaultLookAndFeel = False
        Me.ContenitoreTAB.Margin = New System.Windows.Forms.Padding(15, 10, 15, 15)
        Me.ContenitoreTAB.Name = "ContenitoreTAB"
        Me.ContenitoreTAB.SelectedTabPage = Me.TABPrincipale
        Me.ContenitoreTAB.Size = New System.Drawing.Size(732, 424)
        Me.ContenitoreTAB.TabIndex = 1
        Me.ContenitoreTAB.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.TABPrincipale})
        '
        'TABPrincipale
        '
        Me.TABPrincipale.Controls.Add(Me.TableLayoutPanel2)
        Me.TABPrincipale.Name = "TABPrincipale"
        Me.TABPrincipale.Size = New System.Drawing.Size(726, 394)
        Me.TABPrincipale.Text = "Principale"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.CeSchemaMobile1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel3, 0, 2)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(726, 394)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'CeSchemaMobile1
        '
        Me.CeSchemaMobile1.BackColor = System.Drawing.Color.White
        Me.CeSchemaMobile1.Dettaglio = Nothing
        Me.CeSchemaMobile1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CeSchemaMobile1.Location = New System.Drawing.Point(0, 0)
        Me.CeSchemaMobile1.Margin = New System.Windows.Forms.Padding(0)
        Me.CeSchemaMobile1.Name = "CeSchemaMobile1"
        Me.CeSchemaMobile1.Pannello = ""
        Me.CeSchemaMobile1.Size = New System.Drawing.Size(726, 30)
        Me.CeSchemaMobile1.TabIndex = 1
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel4, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.CeSchemaMobile3, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.CeSchemaMobile4, 2, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 364)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(726, 30)
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.CeSchemaMobile2, 0, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel4.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 3
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 0.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 0.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(242, 30)
        Me.TableLayoutPanel4.TabIndex = 3
        '
        'CeSchemaMobile2
        '
        Me.CeSchemaMobile2.BackColor = System.Drawing.Color.White
        Me.CeSchemaMobile2.Dettaglio = Nothing
        Me.CeSchemaMobile2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CeSchemaMobile2.Location = New System.Drawing.Point(5, 0)
        Me.CeSchemaMobile2.Margin = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.CeSchemaMobile2.Name = "CeSchemaMobile2"
        Me.CeSchemaMobile2.Pannello = ""
        Me.CeSchemaMobile2.Size = New System.Drawing.Size(237, 30)
        Me.CeSchemaMobile2.TabIndex = 0
        '
        'CeSchemaMobile3
        '
        Me.CeSchemaMobile3.BackColor = System.Drawing.Color.White
        Me.CeSchemaMobile3.Dettaglio = Nothing
        Me.CeSchemaMobile3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CeSchemaMobile3.Location = New System.Drawing.Point(242, 0)
        Me.CeSchemaMobile3.Margin = New System.Windows.Forms.Padding(0)
        Me.CeSchemaMobile3.Name = "CeSchemaMobile3"
        Me.CeSchemaMobile3.Pannello = ""
        Me.CeSchemaMobile3.Size = New System.Drawing.Size(242, 30)
        Me.CeSchemaMobile3.TabIndex = 4
        '
        'CeSchemaMobile4
        '
        Me.CeSchemaMobile4.BackColor = System.Drawing.Color.White
        Me.CeSchemaMobile4.Dettaglio = Nothing
        Me.CeSchemaMobile4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CeSchemaMobile4.Location = New System.Drawing.Point(484, 0)
        Me.CeSchemaMobile4.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.CeSchemaMobile4.Name = "CeSchemaMobile4"
        Me.CeSchemaMobile4.Pannello = ""
        Me.CeSchemaMobile4.Size = New System.Drawing.Size(237, 30)
        Me.CeSchemaMobile4.TabIndex = 5
        '
        'CEDettaglioMobile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "CEDettaglioMobile"
        Me.Size = New System.Drawing.Size(762, 509)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ContenitoreTAB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContenitoreTAB.ResumeLayout(False)
        Me.TABPrincipale.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Docked to fill the control. Row 0 is fixed at 60 pixels for Panel1, and row 1 takes all
    ''' remaining height for ContenitoreTAB.
    ''' </summary>
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Panel1 As Panel
    ''' <summary>
    ''' The buttons are named by number, not role: SimpleButton4 is "Salva", SimpleButton1 is
    ''' "Azioni", SimpleButton2 is "Chiudi".
    ''' </summary>
    Friend WithEvents SimpleButton4 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton2 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label1 As Label
    ''' <summary>
    ''' Starts with TABPrincipale as its only and selected page. Its 15/10/15/15 margin insets it
    ''' within row 1.
    ''' </summary>
    Friend WithEvents ContenitoreTAB As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents TABPrincipale As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    ''' <summary>
    ''' CeSchemaMobile1 fills the fixed 30-pixel top row of TableLayoutPanel2. CeSchemaMobile2 to 4
    ''' split its 30-pixel bottom row into three equal columns.
    ''' </summary>
    Friend WithEvents CeSchemaMobile1 As CESezioneMobile
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    ''' <summary>
    ''' Declares three rows, but the two 0-pixel absolute rows leave all height to CeSchemaMobile2
    ''' in row 0.
    ''' </summary>
    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents CeSchemaMobile2 As CESezioneMobile
    Friend WithEvents CeSchemaMobile3 As CESezioneMobile
    ''' <summary>
    ''' Each column of TableLayoutPanel3 is 242 pixels wide. The 5-pixel outer margins on
    ''' CeSchemaMobile2 and 4 make them 237 wide, while CeSchemaMobile3 keeps 242.
    ''' </summary>
    Friend WithEvents CeSchemaMobile4 As CESezioneMobile
End Class
