<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FMessaggio
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FMessaggio))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TileNavPane1 = New DevExpress.XtraBars.Navigation.TileNavPane()
        Me.NavTesto = New DevExpress.XtraBars.Navigation.NavButton()
        Me.NavSI = New DevExpress.XtraBars.Navigation.NavButton()
        Me.NavNO = New DevExpress.XtraBars.Navigation.NavButton()
        Me.NavAnnulla = New DevExpress.XtraBars.Navigation.NavButton()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TileNavPane1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(409, 134)
        Me.TableLayoutPanel1.TabIndex = 7
        '
        'TileNavPane1
        '
        Me.TileNavPane1.Appearance.BackColor = System.Drawing.Color.Gray
        Me.TileNavPane1.Appearance.Options.UseBackColor = True
        Me.TileNavPane1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TileNavPane1.ButtonPadding = New System.Windows.Forms.Padding(12)
        Me.TileNavPane1.Buttons.Add(Me.NavTesto)
        Me.TileNavPane1.Buttons.Add(Me.NavSI)
        Me.TileNavPane1.Buttons.Add(Me.NavNO)
        Me.TileNavPane1.Buttons.Add(Me.NavAnnulla)
        Me.TileNavPane1.DefaultCategory.Name = "TileNavCategory1"
        Me.TileNavPane1.DefaultCategory.OptionsDropDown.BackColor = System.Drawing.Color.Empty
        Me.TileNavPane1.DefaultCategory.OwnerCollection = Nothing
        Me.TileNavPane1.DefaultCategory.Tile.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        Me.TileNavPane1.DefaultCategory.Tile.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.Default
        Me.TileNavPane1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TileNavPane1.Location = New System.Drawing.Point(0, 94)
        Me.TileNavPane1.Margin = New System.Windows.Forms.Padding(0)
        Me.TileNavPane1.Name = "TileNavPane1"
        Me.TileNavPane1.OptionsPrimaryDropDown.BackColor = System.Drawing.Color.Empty
        Me.TileNavPane1.OptionsSecondaryDropDown.BackColor = System.Drawing.Color.Empty
        Me.TileNavPane1.Size = New System.Drawing.Size(409, 40)
        Me.TileNavPane1.TabIndex = 5
        Me.TileNavPane1.Text = "TileNavPane1"
        '
        'NavTesto
        '
        Me.NavTesto.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Left
        Me.NavTesto.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.NavTesto.Appearance.Options.UseFont = True
        Me.NavTesto.Appearance.Options.UseTextOptions = True
        Me.NavTesto.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Me.NavTesto.Caption = ""
        Me.NavTesto.Enabled = False
        Me.NavTesto.Name = "NavTesto"
        '
        'NavSI
        '
        Me.NavSI.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
        Me.NavSI.Appearance.Font = New System.Drawing.Font("Calibri", 14.0!)
        Me.NavSI.Appearance.Options.UseFont = True
        Me.NavSI.AppearanceHovered.Font = New System.Drawing.Font("Calibri", 14.0!)
        Me.NavSI.AppearanceHovered.Options.UseFont = True
        Me.NavSI.AppearanceSelected.Font = New System.Drawing.Font("Calibri", 14.0!)
        Me.NavSI.AppearanceSelected.Options.UseFont = True
        Me.NavSI.Caption = "SI"
        Me.NavSI.Name = "NavSI"
        '
        'NavNO
        '
        Me.NavNO.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
        Me.NavNO.Appearance.Font = New System.Drawing.Font("Calibri", 14.0!)
        Me.NavNO.Appearance.Options.UseFont = True
        Me.NavNO.Appearance.Options.UseTextOptions = True
        Me.NavNO.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.NavNO.AppearanceHovered.Font = New System.Drawing.Font("Calibri", 14.0!)
        Me.NavNO.AppearanceHovered.Options.UseFont = True
        Me.NavNO.AppearanceSelected.Font = New System.Drawing.Font("Calibri", 14.0!)
        Me.NavNO.AppearanceSelected.Options.UseFont = True
        Me.NavNO.Caption = "NO"
        Me.NavNO.GlyphAlignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
        Me.NavNO.Name = "NavNO"
        '
        'NavAnnulla
        '
        Me.NavAnnulla.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
        Me.NavAnnulla.Appearance.Font = New System.Drawing.Font("Calibri", 14.0!)
        Me.NavAnnulla.Appearance.Options.UseFont = True
        Me.NavAnnulla.AppearanceHovered.Font = New System.Drawing.Font("Calibri", 14.0!)
        Me.NavAnnulla.AppearanceHovered.Options.UseFont = True
        Me.NavAnnulla.AppearanceSelected.Font = New System.Drawing.Font("Calibri", 14.0!)
        Me.NavAnnulla.AppearanceSelected.Options.UseFont = True
        Me.NavAnnulla.Caption = "ANNULLA"
        Me.NavAnnulla.Name = "NavAnnulla"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox1, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(409, 94)
        Me.TableLayoutPanel2.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.Label1.Location = New System.Drawing.Point(105, 5)
        Me.Label1.Margin = New System.Windows.Forms.Padding(5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(299, 84)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "la vispa teresa brucava l'erbetta gentil farfalletta mentre andava al mercato a pr" &
    "endere il gelato"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(94, 88)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 7
        Me.PictureBox1.TabStop = False
        '
        'FMessaggio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(409, 134)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.LookAndFeel.SkinName = "Foggy"
        Me.LookAndFeel.UseDefaultLookAndFeel = False
        Me.Name = "FMessaggio"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FMessaggio"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TileNavPane1 As DevExpress.XtraBars.Navigation.TileNavPane
    Friend WithEvents NavTesto As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents NavSI As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents NavNO As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents NavAnnulla As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents Label1 As Label
    Friend WithEvents PictureBox1 As PictureBox
End Class
