<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FFirma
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
  'Non modificarla nell'editor del codice.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FFirma))
    Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
    Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
    Me.SimpleButton4 = New DevExpress.XtraEditors.SimpleButton()
    Me.PictureEdit1 = New DevExpress.XtraEditors.PictureEdit()
    Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
    Me.TableLayoutPanel1.SuspendLayout()
    Me.TableLayoutPanel2.SuspendLayout()
    CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'TableLayoutPanel1
    '
    Me.TableLayoutPanel1.BackColor = System.Drawing.Color.White
    Me.TableLayoutPanel1.ColumnCount = 1
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
    Me.TableLayoutPanel1.Controls.Add(Me.PictureEdit1, 0, 0)
    Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
    Me.TableLayoutPanel1.RowCount = 2
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 54.0!))
    Me.TableLayoutPanel1.Size = New System.Drawing.Size(522, 311)
    Me.TableLayoutPanel1.TabIndex = 4
    '
    'TableLayoutPanel2
    '
    Me.TableLayoutPanel2.ColumnCount = 3
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 142.0!))
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
    Me.TableLayoutPanel2.Controls.Add(Me.SimpleButton4, 2, 0)
    Me.TableLayoutPanel2.Controls.Add(Me.SimpleButton1, 1, 0)
    Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 257)
    Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
    Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
    Me.TableLayoutPanel2.RowCount = 1
    Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel2.Size = New System.Drawing.Size(522, 54)
    Me.TableLayoutPanel2.TabIndex = 8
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
    Me.SimpleButton4.Location = New System.Drawing.Point(379, 7)
    Me.SimpleButton4.LookAndFeel.SkinName = "Foggy"
    Me.SimpleButton4.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
    Me.SimpleButton4.LookAndFeel.UseDefaultLookAndFeel = False
    Me.SimpleButton4.Margin = New System.Windows.Forms.Padding(7, 7, 15, 15)
    Me.SimpleButton4.Name = "SimpleButton4"
    Me.SimpleButton4.Size = New System.Drawing.Size(128, 32)
    Me.SimpleButton4.TabIndex = 6
    Me.SimpleButton4.Text = "OK"
    '
    'PictureEdit1
    '
    Me.PictureEdit1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PictureEdit1.Location = New System.Drawing.Point(15, 15)
    Me.PictureEdit1.Margin = New System.Windows.Forms.Padding(15, 15, 15, 5)
    Me.PictureEdit1.Name = "PictureEdit1"
    Me.PictureEdit1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
    Me.PictureEdit1.Properties.ShowMenu = False
    Me.PictureEdit1.Size = New System.Drawing.Size(492, 237)
    Me.PictureEdit1.TabIndex = 9
    '
    'SimpleButton1
    '
    Me.SimpleButton1.AllowFocus = False
    Me.SimpleButton1.Appearance.BackColor = System.Drawing.Color.IndianRed
    Me.SimpleButton1.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
    Me.SimpleButton1.Appearance.ForeColor = System.Drawing.Color.White
    Me.SimpleButton1.Appearance.Options.UseBackColor = True
    Me.SimpleButton1.Appearance.Options.UseFont = True
    Me.SimpleButton1.Appearance.Options.UseForeColor = True
    Me.SimpleButton1.Cursor = System.Windows.Forms.Cursors.Hand
    Me.SimpleButton1.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleRight
    Me.SimpleButton1.Location = New System.Drawing.Point(237, 7)
    Me.SimpleButton1.LookAndFeel.SkinName = "Foggy"
    Me.SimpleButton1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
    Me.SimpleButton1.LookAndFeel.UseDefaultLookAndFeel = False
    Me.SimpleButton1.Margin = New System.Windows.Forms.Padding(7, 7, 7, 15)
    Me.SimpleButton1.Name = "SimpleButton1"
    Me.SimpleButton1.Size = New System.Drawing.Size(128, 32)
    Me.SimpleButton1.TabIndex = 8
    Me.SimpleButton1.Text = "Reset"
    '
    'FFirma
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(522, 311)
    Me.Controls.Add(Me.TableLayoutPanel1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.LookAndFeel.UseDefaultLookAndFeel = False
    Me.Name = "FFirma"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Firma"
    Me.TableLayoutPanel1.ResumeLayout(False)
    Me.TableLayoutPanel2.ResumeLayout(False)
    CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents TableLayoutPanel1 As Windows.Forms.TableLayoutPanel
  Friend WithEvents TableLayoutPanel2 As Windows.Forms.TableLayoutPanel
  Friend WithEvents SimpleButton4 As DevExpress.XtraEditors.SimpleButton
  Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
  Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
End Class
