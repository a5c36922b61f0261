<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FAttivazione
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FAttivazione))
        Me.TileNavPane1 = New DevExpress.XtraBars.Navigation.TileNavPane()
        Me.NavTesto = New DevExpress.XtraBars.Navigation.NavButton()
        Me.NavButton2 = New DevExpress.XtraBars.Navigation.NavButton()
        Me.NavIndietro = New DevExpress.XtraBars.Navigation.NavButton()
        Me.NavAvanti = New DevExpress.XtraBars.Navigation.NavButton()
        Me.NavChiudi = New DevExpress.XtraBars.Navigation.NavButton()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TileNavPane1
        '
        Me.TileNavPane1.Appearance.BackColor = System.Drawing.Color.Gray
        Me.TileNavPane1.Appearance.Options.UseBackColor = True
        Me.TileNavPane1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TileNavPane1.ButtonPadding = New System.Windows.Forms.Padding(12)
        Me.TileNavPane1.Buttons.Add(Me.NavTesto)
        Me.TileNavPane1.Buttons.Add(Me.NavButton2)
        Me.TileNavPane1.Buttons.Add(Me.NavIndietro)
        Me.TileNavPane1.Buttons.Add(Me.NavAvanti)
        Me.TileNavPane1.Buttons.Add(Me.NavChiudi)
        '
        '
        '
        Me.TileNavPane1.DefaultCategory.Name = "TileNavCategory1"
        Me.TileNavPane1.DefaultCategory.OptionsDropDown.BackColor = System.Drawing.Color.Empty
        Me.TileNavPane1.DefaultCategory.OwnerCollection = Nothing
        Me.TileNavPane1.DefaultCategory.Tile.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        Me.TileNavPane1.DefaultCategory.Tile.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.[Default]
        Me.TileNavPane1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TileNavPane1.Location = New System.Drawing.Point(0, 107)
        Me.TileNavPane1.Margin = New System.Windows.Forms.Padding(0)
        Me.TileNavPane1.Name = "TileNavPane1"
        Me.TileNavPane1.OptionsPrimaryDropDown.BackColor = System.Drawing.Color.Empty
        Me.TileNavPane1.OptionsSecondaryDropDown.BackColor = System.Drawing.Color.Empty
        Me.TileNavPane1.Size = New System.Drawing.Size(578, 40)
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
        'NavButton2
        '
        Me.NavButton2.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
        Me.NavButton2.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.NavButton2.Appearance.Options.UseFont = True
        Me.NavButton2.AppearanceHovered.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.NavButton2.AppearanceHovered.Options.UseFont = True
        Me.NavButton2.AppearanceSelected.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.NavButton2.AppearanceSelected.Options.UseFont = True
        Me.NavButton2.Caption = "|"
        Me.NavButton2.Enabled = False
        Me.NavButton2.Name = "NavButton2"
        Me.NavButton2.Padding = New System.Windows.Forms.Padding(1)
        '
        'NavIndietro
        '
        Me.NavIndietro.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
        Me.NavIndietro.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.NavIndietro.Appearance.Options.UseFont = True
        Me.NavIndietro.AppearanceHovered.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.NavIndietro.AppearanceHovered.Options.UseFont = True
        Me.NavIndietro.AppearanceSelected.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.NavIndietro.AppearanceSelected.Options.UseFont = True
        Me.NavIndietro.Caption = "Conferma"
        Me.NavIndietro.Name = "NavIndietro"
        '
        'NavAvanti
        '
        Me.NavAvanti.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
        Me.NavAvanti.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.NavAvanti.Appearance.Options.UseFont = True
        Me.NavAvanti.Appearance.Options.UseTextOptions = True
        Me.NavAvanti.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.NavAvanti.AppearanceHovered.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.NavAvanti.AppearanceHovered.Options.UseFont = True
        Me.NavAvanti.AppearanceSelected.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.NavAvanti.AppearanceSelected.Options.UseFont = True
        Me.NavAvanti.Caption = "L'email non è arrivata"
        Me.NavAvanti.GlyphAlignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
        Me.NavAvanti.Name = "NavAvanti"
        '
        'NavChiudi
        '
        Me.NavChiudi.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
        Me.NavChiudi.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.NavChiudi.Appearance.Options.UseFont = True
        Me.NavChiudi.AppearanceHovered.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.NavChiudi.AppearanceHovered.Options.UseFont = True
        Me.NavChiudi.AppearanceSelected.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.NavChiudi.AppearanceSelected.Options.UseFont = True
        Me.NavChiudi.Caption = "Annulla"
        Me.NavChiudi.Name = "NavChiudi"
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
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(578, 147)
        Me.TableLayoutPanel1.TabIndex = 6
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
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(578, 107)
        Me.TableLayoutPanel2.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.Label1.Location = New System.Drawing.Point(105, 5)
        Me.Label1.Margin = New System.Windows.Forms.Padding(5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(468, 97)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Label1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(94, 101)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 7
        Me.PictureBox1.TabStop = False
        '
        'FAttivazione
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(578, 147)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.LookAndFeel.SkinName = "Foggy"
        Me.LookAndFeel.UseDefaultLookAndFeel = False
        Me.Name = "FAttivazione"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FAttivazione"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TileNavPane1 As DevExpress.XtraBars.Navigation.TileNavPane
    Friend WithEvents NavTesto As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents NavIndietro As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents NavAvanti As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents NavChiudi As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents NavButton2 As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents Label1 As Label
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents PictureBox1 As PictureBox
End Class
