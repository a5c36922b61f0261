Partial Class FReportScript
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata nella finestra di progettazione
    'non modificarla nell'editor del codice.
   <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FReportScript))
    Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
    Me.TileNavPane1 = New DevExpress.XtraBars.Navigation.TileNavPane()
    Me.NavButton2 = New DevExpress.XtraBars.Navigation.NavButton()
    Me.NavButton3 = New DevExpress.XtraBars.Navigation.NavButton()
    Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
    Me.MemoEdit1 = New DevExpress.XtraEditors.MemoEdit()
    Me.Panel2 = New System.Windows.Forms.Panel()
    Me.SimpleButton4 = New DevExpress.XtraEditors.SimpleButton()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.SimpleButton5 = New DevExpress.XtraEditors.SimpleButton()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.SimpleButton2 = New DevExpress.XtraEditors.SimpleButton()
    Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
    Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
    Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage()
    Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
    Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
    Me.TableLayoutPanel15 = New System.Windows.Forms.TableLayoutPanel()
    Me.Contenitore1 = New DevExpress.XtraEditors.XtraScrollableControl()
    Me.TileNavPane6 = New DevExpress.XtraBars.Navigation.TileNavPane()
    Me.NavButton11 = New DevExpress.XtraBars.Navigation.NavButton()
    Me.ContenitoreTAB = New DevExpress.XtraTab.XtraTabControl()
    Me.XtraTabPage6 = New DevExpress.XtraTab.XtraTabPage()
    Me.AccordionControl1 = New DevExpress.XtraBars.Navigation.AccordionControl()
    Me.XtraTabPage7 = New DevExpress.XtraTab.XtraTabPage()
    Me.AccordionControl4 = New DevExpress.XtraBars.Navigation.AccordionControl()
    Me.XtraTabPage8 = New DevExpress.XtraTab.XtraTabPage()
    Me.AccordionControl5 = New DevExpress.XtraBars.Navigation.AccordionControl()
    Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
    Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
    Me.TileNavPane2 = New DevExpress.XtraBars.Navigation.TileNavPane()
    Me.NavButton18 = New DevExpress.XtraBars.Navigation.NavButton()
    Me.NavButton1 = New DevExpress.XtraBars.Navigation.NavButton()
    Me.NavButton5 = New DevExpress.XtraBars.Navigation.NavButton()
    Me.NavButton12 = New DevExpress.XtraBars.Navigation.NavButton()
    Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
    Me.XtraTabPage2 = New DevExpress.XtraTab.XtraTabPage()
    Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
    Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel()
    Me.TableLayoutPanel16 = New System.Windows.Forms.TableLayoutPanel()
    Me.Contenitore2 = New DevExpress.XtraEditors.XtraScrollableControl()
    Me.TileNavPane7 = New DevExpress.XtraBars.Navigation.TileNavPane()
    Me.NavButton15 = New DevExpress.XtraBars.Navigation.NavButton()
    Me.XtraTabControl2 = New DevExpress.XtraTab.XtraTabControl()
    Me.XtraTabPage9 = New DevExpress.XtraTab.XtraTabPage()
    Me.AccordionControl2 = New DevExpress.XtraBars.Navigation.AccordionControl()
    Me.XtraTabPage10 = New DevExpress.XtraTab.XtraTabPage()
    Me.AccordionControl7 = New DevExpress.XtraBars.Navigation.AccordionControl()
    Me.XtraTabPage11 = New DevExpress.XtraTab.XtraTabPage()
    Me.AccordionControl8 = New DevExpress.XtraBars.Navigation.AccordionControl()
    Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
    Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel()
    Me.TileNavPane3 = New DevExpress.XtraBars.Navigation.TileNavPane()
    Me.NavButton4 = New DevExpress.XtraBars.Navigation.NavButton()
    Me.NavButton6 = New DevExpress.XtraBars.Navigation.NavButton()
    Me.NavButton13 = New DevExpress.XtraBars.Navigation.NavButton()
    Me.TableLayoutPanel10 = New System.Windows.Forms.TableLayoutPanel()
    Me.XtraTabPage4 = New DevExpress.XtraTab.XtraTabPage()
    Me.TableLayoutPanel12 = New System.Windows.Forms.TableLayoutPanel()
    Me.TableLayoutPanel17 = New System.Windows.Forms.TableLayoutPanel()
    Me.Contenitore3 = New DevExpress.XtraEditors.XtraScrollableControl()
    Me.TileNavPane8 = New DevExpress.XtraBars.Navigation.TileNavPane()
    Me.NavButton16 = New DevExpress.XtraBars.Navigation.NavButton()
    Me.XtraTabControl3 = New DevExpress.XtraTab.XtraTabControl()
    Me.XtraTabPage12 = New DevExpress.XtraTab.XtraTabPage()
    Me.AccordionControl3 = New DevExpress.XtraBars.Navigation.AccordionControl()
    Me.XtraTabPage13 = New DevExpress.XtraTab.XtraTabPage()
    Me.AccordionControl9 = New DevExpress.XtraBars.Navigation.AccordionControl()
    Me.XtraTabPage14 = New DevExpress.XtraTab.XtraTabPage()
    Me.AccordionControl10 = New DevExpress.XtraBars.Navigation.AccordionControl()
    Me.PanelControl3 = New DevExpress.XtraEditors.PanelControl()
    Me.TableLayoutPanel13 = New System.Windows.Forms.TableLayoutPanel()
    Me.TileNavPane5 = New DevExpress.XtraBars.Navigation.TileNavPane()
    Me.NavButton9 = New DevExpress.XtraBars.Navigation.NavButton()
    Me.NavButton10 = New DevExpress.XtraBars.Navigation.NavButton()
    Me.NavButton14 = New DevExpress.XtraBars.Navigation.NavButton()
    Me.TableLayoutPanel14 = New System.Windows.Forms.TableLayoutPanel()
    Me.XtraTabPage3 = New DevExpress.XtraTab.XtraTabPage()
    Me.TableLayoutPanel11 = New System.Windows.Forms.TableLayoutPanel()
    Me.TileNavPane4 = New DevExpress.XtraBars.Navigation.TileNavPane()
    Me.NavButton7 = New DevExpress.XtraBars.Navigation.NavButton()
    Me.NavButton8 = New DevExpress.XtraBars.Navigation.NavButton()
    Me.CReportScript1 = New CReportScript()
    Me.XtraTabPage5 = New DevExpress.XtraTab.XtraTabPage()
    Me.Csql1 = New CSQL()
    Me.BM = New DevExpress.XtraBars.BarManager(Me.components)
    Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
    Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
    Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
    Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
    Me.PM = New DevExpress.XtraBars.PopupMenu(Me.components)
    Me.TableLayoutPanel2.SuspendLayout()
    Me.TableLayoutPanel5.SuspendLayout()
    CType(Me.MemoEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.Panel2.SuspendLayout()
    Me.Panel1.SuspendLayout()
    CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.XtraTabControl1.SuspendLayout()
    Me.XtraTabPage1.SuspendLayout()
    Me.TableLayoutPanel6.SuspendLayout()
    Me.TableLayoutPanel1.SuspendLayout()
    Me.TableLayoutPanel15.SuspendLayout()
    CType(Me.ContenitoreTAB, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.ContenitoreTAB.SuspendLayout()
    Me.XtraTabPage6.SuspendLayout()
    CType(Me.AccordionControl1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.XtraTabPage7.SuspendLayout()
    CType(Me.AccordionControl4, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.XtraTabPage8.SuspendLayout()
    CType(Me.AccordionControl5, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.PanelControl1.SuspendLayout()
    Me.TableLayoutPanel4.SuspendLayout()
    Me.XtraTabPage2.SuspendLayout()
    Me.TableLayoutPanel7.SuspendLayout()
    Me.TableLayoutPanel8.SuspendLayout()
    Me.TableLayoutPanel16.SuspendLayout()
    CType(Me.XtraTabControl2, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.XtraTabControl2.SuspendLayout()
    Me.XtraTabPage9.SuspendLayout()
    CType(Me.AccordionControl2, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.XtraTabPage10.SuspendLayout()
    CType(Me.AccordionControl7, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.XtraTabPage11.SuspendLayout()
    CType(Me.AccordionControl8, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.PanelControl2.SuspendLayout()
    Me.TableLayoutPanel9.SuspendLayout()
    Me.XtraTabPage4.SuspendLayout()
    Me.TableLayoutPanel12.SuspendLayout()
    Me.TableLayoutPanel17.SuspendLayout()
    CType(Me.XtraTabControl3, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.XtraTabControl3.SuspendLayout()
    Me.XtraTabPage12.SuspendLayout()
    CType(Me.AccordionControl3, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.XtraTabPage13.SuspendLayout()
    CType(Me.AccordionControl9, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.XtraTabPage14.SuspendLayout()
    CType(Me.AccordionControl10, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.PanelControl3.SuspendLayout()
    Me.TableLayoutPanel13.SuspendLayout()
    Me.XtraTabPage3.SuspendLayout()
    Me.TableLayoutPanel11.SuspendLayout()
    Me.XtraTabPage5.SuspendLayout()
    CType(Me.BM, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.PM, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'TableLayoutPanel2
    '
    Me.TableLayoutPanel2.BackColor = System.Drawing.Color.White
    Me.TableLayoutPanel2.ColumnCount = 1
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel2.Controls.Add(Me.TileNavPane1, 0, 3)
    Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel5, 0, 2)
    Me.TableLayoutPanel2.Controls.Add(Me.Panel1, 0, 0)
    Me.TableLayoutPanel2.Controls.Add(Me.XtraTabControl1, 0, 1)
    Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
    Me.TableLayoutPanel2.RowCount = 4
    Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
    Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
    Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
    Me.TableLayoutPanel2.Size = New System.Drawing.Size(1140, 610)
    Me.TableLayoutPanel2.TabIndex = 10
    '
    'TileNavPane1
    '
    Me.TileNavPane1.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(73, Byte), Integer), CType(CType(88, Byte), Integer))
    Me.TileNavPane1.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
    Me.TileNavPane1.Appearance.Options.UseBackColor = True
    Me.TileNavPane1.Appearance.Options.UseFont = True
    Me.TileNavPane1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.TileNavPane1.ButtonPadding = New System.Windows.Forms.Padding(12)
    Me.TileNavPane1.Buttons.Add(Me.NavButton2)
    Me.TileNavPane1.Buttons.Add(Me.NavButton3)
    Me.TileNavPane1.DefaultCategory.Name = "TileNavCategory1"
    Me.TileNavPane1.DefaultCategory.OptionsDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane1.DefaultCategory.OwnerCollection = Nothing
    Me.TileNavPane1.DefaultCategory.Tile.DropDownOptions.BeakColor = System.Drawing.Color.Empty
    Me.TileNavPane1.DefaultCategory.Tile.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.[Default]
    Me.TileNavPane1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TileNavPane1.Location = New System.Drawing.Point(0, 585)
    Me.TileNavPane1.Margin = New System.Windows.Forms.Padding(0)
    Me.TileNavPane1.Name = "TileNavPane1"
    Me.TileNavPane1.OptionsPrimaryDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane1.OptionsSecondaryDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane1.Size = New System.Drawing.Size(1140, 25)
    Me.TileNavPane1.TabIndex = 18
    Me.TileNavPane1.Text = "TileNavPane1"
    '
    'NavButton2
    '
    Me.NavButton2.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Left
    Me.NavButton2.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
    Me.NavButton2.Appearance.Options.UseFont = True
    Me.NavButton2.Caption = "Pronto"
    Me.NavButton2.Enabled = False
    Me.NavButton2.Name = "NavButton2"
    '
    'NavButton3
    '
    Me.NavButton3.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
    Me.NavButton3.Caption = "NO Script D-ONE"
    Me.NavButton3.Name = "NavButton3"
    Me.NavButton3.Visible = False
    '
    'TableLayoutPanel5
    '
    Me.TableLayoutPanel5.BackColor = System.Drawing.Color.White
    Me.TableLayoutPanel5.ColumnCount = 2
    Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 49.0!))
    Me.TableLayoutPanel5.Controls.Add(Me.MemoEdit1, 0, 0)
    Me.TableLayoutPanel5.Controls.Add(Me.Panel2, 1, 0)
    Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel5.Location = New System.Drawing.Point(0, 435)
    Me.TableLayoutPanel5.Margin = New System.Windows.Forms.Padding(0)
    Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
    Me.TableLayoutPanel5.RowCount = 1
    Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel5.Size = New System.Drawing.Size(1140, 150)
    Me.TableLayoutPanel5.TabIndex = 20
    '
    'MemoEdit1
    '
    Me.MemoEdit1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.MemoEdit1.Location = New System.Drawing.Point(10, 0)
    Me.MemoEdit1.Margin = New System.Windows.Forms.Padding(10, 0, 5, 15)
    Me.MemoEdit1.Name = "MemoEdit1"
    Me.MemoEdit1.Properties.Appearance.BackColor = System.Drawing.Color.Gainsboro
    Me.MemoEdit1.Properties.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.MemoEdit1.Properties.Appearance.ForeColor = System.Drawing.Color.Black
    Me.MemoEdit1.Properties.Appearance.Options.UseBackColor = True
    Me.MemoEdit1.Properties.Appearance.Options.UseFont = True
    Me.MemoEdit1.Properties.Appearance.Options.UseForeColor = True
    Me.MemoEdit1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat
    Me.MemoEdit1.Properties.ReadOnly = True
    Me.MemoEdit1.Size = New System.Drawing.Size(1076, 135)
    Me.MemoEdit1.TabIndex = 16
    '
    'Panel2
    '
    Me.Panel2.BackColor = System.Drawing.Color.White
    Me.Panel2.Controls.Add(Me.SimpleButton4)
    Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
    Me.Panel2.Location = New System.Drawing.Point(1091, 0)
    Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
    Me.Panel2.Name = "Panel2"
    Me.Panel2.Size = New System.Drawing.Size(49, 150)
    Me.Panel2.TabIndex = 17
    '
    'SimpleButton4
    '
    Me.SimpleButton4.AllowFocus = False
    Me.SimpleButton4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.SimpleButton4.Appearance.BackColor = System.Drawing.Color.Teal
    Me.SimpleButton4.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
    Me.SimpleButton4.Appearance.ForeColor = System.Drawing.Color.White
    Me.SimpleButton4.Appearance.Options.UseBackColor = True
    Me.SimpleButton4.Appearance.Options.UseFont = True
    Me.SimpleButton4.Appearance.Options.UseForeColor = True
    Me.SimpleButton4.Cursor = System.Windows.Forms.Cursors.Hand
    Me.SimpleButton4.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
    Me.SimpleButton4.Location = New System.Drawing.Point(8, 0)
    Me.SimpleButton4.LookAndFeel.SkinName = "Foggy"
    Me.SimpleButton4.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
    Me.SimpleButton4.LookAndFeel.UseDefaultLookAndFeel = False
    Me.SimpleButton4.Name = "SimpleButton4"
    Me.SimpleButton4.Size = New System.Drawing.Size(30, 30)
    Me.SimpleButton4.TabIndex = 8
    Me.SimpleButton4.Text = "X"
    '
    'Panel1
    '
    Me.Panel1.Controls.Add(Me.SimpleButton5)
    Me.Panel1.Controls.Add(Me.Label1)
    Me.Panel1.Controls.Add(Me.SimpleButton2)
    Me.Panel1.Controls.Add(Me.SimpleButton1)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Panel1.Location = New System.Drawing.Point(0, 0)
    Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(1140, 50)
    Me.Panel1.TabIndex = 13
    '
    'SimpleButton5
    '
    Me.SimpleButton5.AllowFocus = False
    Me.SimpleButton5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.SimpleButton5.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
    Me.SimpleButton5.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
    Me.SimpleButton5.Appearance.ForeColor = System.Drawing.Color.White
    Me.SimpleButton5.Appearance.Options.UseBackColor = True
    Me.SimpleButton5.Appearance.Options.UseFont = True
    Me.SimpleButton5.Appearance.Options.UseForeColor = True
    Me.SimpleButton5.Cursor = System.Windows.Forms.Cursors.Hand
    Me.SimpleButton5.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
    Me.SimpleButton5.Location = New System.Drawing.Point(855, 8)
    Me.SimpleButton5.LookAndFeel.SkinName = "Foggy"
    Me.SimpleButton5.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
    Me.SimpleButton5.LookAndFeel.UseDefaultLookAndFeel = False
    Me.SimpleButton5.Name = "SimpleButton5"
    Me.SimpleButton5.Size = New System.Drawing.Size(85, 32)
    Me.SimpleButton5.TabIndex = 10
    Me.SimpleButton5.Text = "Guida"
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Font = New System.Drawing.Font("Calibri", 20.0!)
    Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
    Me.Label1.Location = New System.Drawing.Point(13, 8)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(86, 33)
    Me.Label1.TabIndex = 8
    Me.Label1.Text = "Label1"
    '
    'SimpleButton2
    '
    Me.SimpleButton2.AllowFocus = False
    Me.SimpleButton2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.SimpleButton2.Appearance.BackColor = System.Drawing.Color.SteelBlue
    Me.SimpleButton2.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
    Me.SimpleButton2.Appearance.ForeColor = System.Drawing.Color.White
    Me.SimpleButton2.Appearance.Options.UseBackColor = True
    Me.SimpleButton2.Appearance.Options.UseFont = True
    Me.SimpleButton2.Appearance.Options.UseForeColor = True
    Me.SimpleButton2.Cursor = System.Windows.Forms.Cursors.Hand
    Me.SimpleButton2.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
    Me.SimpleButton2.Location = New System.Drawing.Point(946, 9)
    Me.SimpleButton2.LookAndFeel.SkinName = "Foggy"
    Me.SimpleButton2.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
    Me.SimpleButton2.LookAndFeel.UseDefaultLookAndFeel = False
    Me.SimpleButton2.Name = "SimpleButton2"
    Me.SimpleButton2.Size = New System.Drawing.Size(85, 32)
    Me.SimpleButton2.TabIndex = 6
    Me.SimpleButton2.Text = "Salva"
    '
    'SimpleButton1
    '
    Me.SimpleButton1.AllowFocus = False
    Me.SimpleButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.SimpleButton1.Appearance.BackColor = System.Drawing.Color.MediumSeaGreen
    Me.SimpleButton1.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
    Me.SimpleButton1.Appearance.ForeColor = System.Drawing.Color.White
    Me.SimpleButton1.Appearance.Options.UseBackColor = True
    Me.SimpleButton1.Appearance.Options.UseFont = True
    Me.SimpleButton1.Appearance.Options.UseForeColor = True
    Me.SimpleButton1.Cursor = System.Windows.Forms.Cursors.Hand
    Me.SimpleButton1.Image = CType(resources.GetObject("SimpleButton1.Image"), System.Drawing.Image)
    Me.SimpleButton1.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
    Me.SimpleButton1.Location = New System.Drawing.Point(1037, 9)
    Me.SimpleButton1.LookAndFeel.SkinName = "Foggy"
    Me.SimpleButton1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
    Me.SimpleButton1.LookAndFeel.UseDefaultLookAndFeel = False
    Me.SimpleButton1.Name = "SimpleButton1"
    Me.SimpleButton1.Size = New System.Drawing.Size(88, 32)
    Me.SimpleButton1.TabIndex = 5
    Me.SimpleButton1.Text = "Azioni"
    '
    'XtraTabControl1
    '
    Me.XtraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.XtraTabControl1.Location = New System.Drawing.Point(10, 60)
    Me.XtraTabControl1.LookAndFeel.SkinName = "Foggy"
    Me.XtraTabControl1.LookAndFeel.UseDefaultLookAndFeel = False
    Me.XtraTabControl1.Margin = New System.Windows.Forms.Padding(10)
    Me.XtraTabControl1.Name = "XtraTabControl1"
    Me.XtraTabControl1.SelectedTabPage = Me.XtraTabPage1
    Me.XtraTabControl1.Size = New System.Drawing.Size(1120, 365)
    Me.XtraTabControl1.TabIndex = 19
    Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage1, Me.XtraTabPage2, Me.XtraTabPage4, Me.XtraTabPage3, Me.XtraTabPage5})
    '
    'XtraTabPage1
    '
    Me.XtraTabPage1.Controls.Add(Me.TableLayoutPanel6)
    Me.XtraTabPage1.Name = "XtraTabPage1"
    Me.XtraTabPage1.Size = New System.Drawing.Size(1116, 340)
    Me.XtraTabPage1.Text = "Interfaccia"
    '
    'TableLayoutPanel6
    '
    Me.TableLayoutPanel6.ColumnCount = 1
    Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel6.Controls.Add(Me.TableLayoutPanel1, 0, 0)
    Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel6.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel6.Margin = New System.Windows.Forms.Padding(0)
    Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
    Me.TableLayoutPanel6.RowCount = 1
    Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 340.0!))
    Me.TableLayoutPanel6.Size = New System.Drawing.Size(1116, 340)
    Me.TableLayoutPanel6.TabIndex = 0
    '
    'TableLayoutPanel1
    '
    Me.TableLayoutPanel1.BackColor = System.Drawing.Color.White
    Me.TableLayoutPanel1.ColumnCount = 3
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel15, 1, 1)
    Me.TableLayoutPanel1.Controls.Add(Me.ContenitoreTAB, 0, 1)
    Me.TableLayoutPanel1.Controls.Add(Me.PanelControl1, 2, 1)
    Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
    Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
    Me.TableLayoutPanel1.RowCount = 2
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel1.Size = New System.Drawing.Size(1116, 340)
    Me.TableLayoutPanel1.TabIndex = 19
    '
    'TableLayoutPanel15
    '
    Me.TableLayoutPanel15.ColumnCount = 1
    Me.TableLayoutPanel15.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel15.Controls.Add(Me.Contenitore1, 0, 1)
    Me.TableLayoutPanel15.Controls.Add(Me.TileNavPane6, 0, 0)
    Me.TableLayoutPanel15.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel15.Location = New System.Drawing.Point(315, 15)
    Me.TableLayoutPanel15.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
    Me.TableLayoutPanel15.Name = "TableLayoutPanel15"
    Me.TableLayoutPanel15.RowCount = 2
    Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
    Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel15.Size = New System.Drawing.Size(285, 310)
    Me.TableLayoutPanel15.TabIndex = 17
    '
    'Contenitore1
    '
    Me.Contenitore1.AlwaysScrollActiveControlIntoView = False
    Me.Contenitore1.Appearance.BackColor = System.Drawing.Color.WhiteSmoke
    Me.Contenitore1.Appearance.Options.UseBackColor = True
    Me.Contenitore1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Contenitore1.Location = New System.Drawing.Point(0, 25)
    Me.Contenitore1.LookAndFeel.SkinName = "Foggy"
    Me.Contenitore1.LookAndFeel.UseDefaultLookAndFeel = False
    Me.Contenitore1.Margin = New System.Windows.Forms.Padding(0)
    Me.Contenitore1.Name = "Contenitore1"
    Me.Contenitore1.Size = New System.Drawing.Size(285, 285)
    Me.Contenitore1.TabIndex = 14
    '
    'TileNavPane6
    '
    Me.TileNavPane6.Appearance.BackColor = System.Drawing.Color.Gainsboro
    Me.TileNavPane6.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
    Me.TileNavPane6.Appearance.ForeColor = System.Drawing.Color.Black
    Me.TileNavPane6.Appearance.Options.UseBackColor = True
    Me.TileNavPane6.Appearance.Options.UseFont = True
    Me.TileNavPane6.Appearance.Options.UseForeColor = True
    Me.TileNavPane6.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.TileNavPane6.ButtonPadding = New System.Windows.Forms.Padding(12)
    Me.TileNavPane6.Buttons.Add(Me.NavButton11)
    Me.TileNavPane6.DefaultCategory.Name = "TileNavCategory6"
    Me.TileNavPane6.DefaultCategory.OptionsDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane6.DefaultCategory.OwnerCollection = Nothing
    Me.TileNavPane6.DefaultCategory.Tile.DropDownOptions.BeakColor = System.Drawing.Color.Empty
    Me.TileNavPane6.DefaultCategory.Tile.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.[Default]
    Me.TileNavPane6.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TileNavPane6.Location = New System.Drawing.Point(0, 0)
    Me.TileNavPane6.Margin = New System.Windows.Forms.Padding(0)
    Me.TileNavPane6.Name = "TileNavPane6"
    Me.TileNavPane6.OptionsPrimaryDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane6.OptionsSecondaryDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane6.Size = New System.Drawing.Size(285, 25)
    Me.TileNavPane6.TabIndex = 19
    Me.TileNavPane6.Text = "TileNavPane6"
    '
    'NavButton11
    '
    Me.NavButton11.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
    Me.NavButton11.Caption = "Close"
    Me.NavButton11.Name = "NavButton11"
    '
    'ContenitoreTAB
    '
    Me.ContenitoreTAB.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
    Me.ContenitoreTAB.BorderStylePage = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
    Me.ContenitoreTAB.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ContenitoreTAB.HeaderLocation = DevExpress.XtraTab.TabHeaderLocation.Top
    Me.ContenitoreTAB.HeaderOrientation = DevExpress.XtraTab.TabOrientation.Vertical
    Me.ContenitoreTAB.Location = New System.Drawing.Point(15, 15)
    Me.ContenitoreTAB.LookAndFeel.SkinName = "Foggy"
    Me.ContenitoreTAB.LookAndFeel.UseDefaultLookAndFeel = False
    Me.ContenitoreTAB.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
    Me.ContenitoreTAB.Name = "ContenitoreTAB"
    Me.ContenitoreTAB.SelectedTabPage = Me.XtraTabPage6
    Me.ContenitoreTAB.Size = New System.Drawing.Size(285, 310)
    Me.ContenitoreTAB.TabIndex = 16
    Me.ContenitoreTAB.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage6, Me.XtraTabPage7, Me.XtraTabPage8})
    '
    'XtraTabPage6
    '
    Me.XtraTabPage6.Controls.Add(Me.AccordionControl1)
    Me.XtraTabPage6.Name = "XtraTabPage6"
    Me.XtraTabPage6.Size = New System.Drawing.Size(259, 306)
    Me.XtraTabPage6.Text = "Glossario"
    '
    'AccordionControl1
    '
    Me.AccordionControl1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.AccordionControl1.Location = New System.Drawing.Point(0, 0)
    Me.AccordionControl1.LookAndFeel.SkinName = "Foggy"
    Me.AccordionControl1.LookAndFeel.UseDefaultLookAndFeel = False
    Me.AccordionControl1.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
    Me.AccordionControl1.Name = "AccordionControl1"
    Me.AccordionControl1.ShowFilterControl = DevExpress.XtraBars.Navigation.ShowFilterControl.Never
    Me.AccordionControl1.Size = New System.Drawing.Size(259, 306)
    Me.AccordionControl1.TabIndex = 14
    Me.AccordionControl1.Text = "AccordionControl1"
    '
    'XtraTabPage7
    '
    Me.XtraTabPage7.Controls.Add(Me.AccordionControl4)
    Me.XtraTabPage7.Name = "XtraTabPage7"
    Me.XtraTabPage7.Size = New System.Drawing.Size(259, 306)
    Me.XtraTabPage7.Text = "Tabelle"
    '
    'AccordionControl4
    '
    Me.AccordionControl4.Dock = System.Windows.Forms.DockStyle.Fill
    Me.AccordionControl4.Location = New System.Drawing.Point(0, 0)
    Me.AccordionControl4.LookAndFeel.SkinName = "Foggy"
    Me.AccordionControl4.LookAndFeel.UseDefaultLookAndFeel = False
    Me.AccordionControl4.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
    Me.AccordionControl4.Name = "AccordionControl4"
    Me.AccordionControl4.ShowFilterControl = DevExpress.XtraBars.Navigation.ShowFilterControl.Never
    Me.AccordionControl4.Size = New System.Drawing.Size(259, 306)
    Me.AccordionControl4.TabIndex = 15
    Me.AccordionControl4.Text = "AccordionControl4"
    '
    'XtraTabPage8
    '
    Me.XtraTabPage8.Controls.Add(Me.AccordionControl5)
    Me.XtraTabPage8.Name = "XtraTabPage8"
    Me.XtraTabPage8.Size = New System.Drawing.Size(259, 306)
    Me.XtraTabPage8.Text = "Frammenti"
    '
    'AccordionControl5
    '
    Me.AccordionControl5.Dock = System.Windows.Forms.DockStyle.Fill
    Me.AccordionControl5.Location = New System.Drawing.Point(0, 0)
    Me.AccordionControl5.LookAndFeel.SkinName = "Foggy"
    Me.AccordionControl5.LookAndFeel.UseDefaultLookAndFeel = False
    Me.AccordionControl5.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
    Me.AccordionControl5.Name = "AccordionControl5"
    Me.AccordionControl5.ShowFilterControl = DevExpress.XtraBars.Navigation.ShowFilterControl.Never
    Me.AccordionControl5.Size = New System.Drawing.Size(259, 306)
    Me.AccordionControl5.TabIndex = 15
    Me.AccordionControl5.Text = "AccordionControl5"
    '
    'PanelControl1
    '
    Me.PanelControl1.Controls.Add(Me.TableLayoutPanel4)
    Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PanelControl1.Location = New System.Drawing.Point(615, 15)
    Me.PanelControl1.Margin = New System.Windows.Forms.Padding(15, 0, 15, 15)
    Me.PanelControl1.Name = "PanelControl1"
    Me.PanelControl1.Size = New System.Drawing.Size(486, 310)
    Me.PanelControl1.TabIndex = 0
    '
    'TableLayoutPanel4
    '
    Me.TableLayoutPanel4.ColumnCount = 1
    Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel4.Controls.Add(Me.TileNavPane2, 0, 0)
    Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel3, 0, 1)
    Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel4.Location = New System.Drawing.Point(2, 2)
    Me.TableLayoutPanel4.Margin = New System.Windows.Forms.Padding(0)
    Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
    Me.TableLayoutPanel4.RowCount = 2
    Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
    Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel4.Size = New System.Drawing.Size(482, 306)
    Me.TableLayoutPanel4.TabIndex = 1
    '
    'TileNavPane2
    '
    Me.TileNavPane2.Appearance.BackColor = System.Drawing.Color.Gainsboro
    Me.TileNavPane2.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
    Me.TileNavPane2.Appearance.ForeColor = System.Drawing.Color.Black
    Me.TileNavPane2.Appearance.Options.UseBackColor = True
    Me.TileNavPane2.Appearance.Options.UseFont = True
    Me.TileNavPane2.Appearance.Options.UseForeColor = True
    Me.TileNavPane2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.TileNavPane2.ButtonPadding = New System.Windows.Forms.Padding(12)
    Me.TileNavPane2.Buttons.Add(Me.NavButton18)
    Me.TileNavPane2.Buttons.Add(Me.NavButton1)
    Me.TileNavPane2.Buttons.Add(Me.NavButton5)
    Me.TileNavPane2.Buttons.Add(Me.NavButton12)
    Me.TileNavPane2.DefaultCategory.Name = "TileNavCategory2"
    Me.TileNavPane2.DefaultCategory.OptionsDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane2.DefaultCategory.OwnerCollection = Nothing
    Me.TileNavPane2.DefaultCategory.Tile.DropDownOptions.BeakColor = System.Drawing.Color.Empty
    Me.TileNavPane2.DefaultCategory.Tile.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.[Default]
    Me.TileNavPane2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TileNavPane2.Location = New System.Drawing.Point(0, 0)
    Me.TileNavPane2.Margin = New System.Windows.Forms.Padding(0)
    Me.TileNavPane2.Name = "TileNavPane2"
    Me.TileNavPane2.OptionsPrimaryDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane2.OptionsSecondaryDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane2.Size = New System.Drawing.Size(482, 25)
    Me.TileNavPane2.TabIndex = 19
    Me.TileNavPane2.Text = "TileNavPane2"
    '
    'NavButton18
    '
    Me.NavButton18.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Left
    Me.NavButton18.Caption = "Help"
    Me.NavButton18.Name = "NavButton18"
    '
    'NavButton1
    '
    Me.NavButton1.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Left
    Me.NavButton1.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
    Me.NavButton1.Appearance.Options.UseFont = True
    Me.NavButton1.Caption = "Find"
    Me.NavButton1.Name = "NavButton1"
    '
    'NavButton5
    '
    Me.NavButton5.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Left
    Me.NavButton5.Caption = "Replace"
    Me.NavButton5.Name = "NavButton5"
    '
    'NavButton12
    '
    Me.NavButton12.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
    Me.NavButton12.Caption = "Color"
    Me.NavButton12.Name = "NavButton12"
    '
    'TableLayoutPanel3
    '
    Me.TableLayoutPanel3.BackColor = System.Drawing.Color.Gainsboro
    Me.TableLayoutPanel3.ColumnCount = 2
    Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
    Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 25)
    Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(0)
    Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
    Me.TableLayoutPanel3.RowCount = 1
    Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel3.Size = New System.Drawing.Size(482, 281)
    Me.TableLayoutPanel3.TabIndex = 0
    '
    'XtraTabPage2
    '
    Me.XtraTabPage2.Controls.Add(Me.TableLayoutPanel7)
    Me.XtraTabPage2.Name = "XtraTabPage2"
    Me.XtraTabPage2.Size = New System.Drawing.Size(1116, 340)
    Me.XtraTabPage2.Text = "Elaborazione"
    '
    'TableLayoutPanel7
    '
    Me.TableLayoutPanel7.ColumnCount = 1
    Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel7.Controls.Add(Me.TableLayoutPanel8, 0, 0)
    Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel7.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel7.Margin = New System.Windows.Forms.Padding(0)
    Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
    Me.TableLayoutPanel7.RowCount = 1
    Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 340.0!))
    Me.TableLayoutPanel7.Size = New System.Drawing.Size(1116, 340)
    Me.TableLayoutPanel7.TabIndex = 1
    '
    'TableLayoutPanel8
    '
    Me.TableLayoutPanel8.BackColor = System.Drawing.Color.White
    Me.TableLayoutPanel8.ColumnCount = 3
    Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
    Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
    Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel8.Controls.Add(Me.TableLayoutPanel16, 1, 1)
    Me.TableLayoutPanel8.Controls.Add(Me.XtraTabControl2, 0, 1)
    Me.TableLayoutPanel8.Controls.Add(Me.PanelControl2, 2, 1)
    Me.TableLayoutPanel8.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel8.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel8.Margin = New System.Windows.Forms.Padding(0)
    Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
    Me.TableLayoutPanel8.RowCount = 2
    Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
    Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel8.Size = New System.Drawing.Size(1116, 340)
    Me.TableLayoutPanel8.TabIndex = 19
    '
    'TableLayoutPanel16
    '
    Me.TableLayoutPanel16.ColumnCount = 1
    Me.TableLayoutPanel16.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel16.Controls.Add(Me.Contenitore2, 0, 1)
    Me.TableLayoutPanel16.Controls.Add(Me.TileNavPane7, 0, 0)
    Me.TableLayoutPanel16.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel16.Location = New System.Drawing.Point(315, 15)
    Me.TableLayoutPanel16.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
    Me.TableLayoutPanel16.Name = "TableLayoutPanel16"
    Me.TableLayoutPanel16.RowCount = 2
    Me.TableLayoutPanel16.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
    Me.TableLayoutPanel16.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel16.Size = New System.Drawing.Size(285, 310)
    Me.TableLayoutPanel16.TabIndex = 17
    '
    'Contenitore2
    '
    Me.Contenitore2.AlwaysScrollActiveControlIntoView = False
    Me.Contenitore2.Appearance.BackColor = System.Drawing.Color.WhiteSmoke
    Me.Contenitore2.Appearance.Options.UseBackColor = True
    Me.Contenitore2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Contenitore2.Location = New System.Drawing.Point(0, 25)
    Me.Contenitore2.LookAndFeel.SkinName = "Foggy"
    Me.Contenitore2.LookAndFeel.UseDefaultLookAndFeel = False
    Me.Contenitore2.Margin = New System.Windows.Forms.Padding(0)
    Me.Contenitore2.Name = "Contenitore2"
    Me.Contenitore2.Size = New System.Drawing.Size(285, 285)
    Me.Contenitore2.TabIndex = 14
    '
    'TileNavPane7
    '
    Me.TileNavPane7.Appearance.BackColor = System.Drawing.Color.Gainsboro
    Me.TileNavPane7.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
    Me.TileNavPane7.Appearance.ForeColor = System.Drawing.Color.Black
    Me.TileNavPane7.Appearance.Options.UseBackColor = True
    Me.TileNavPane7.Appearance.Options.UseFont = True
    Me.TileNavPane7.Appearance.Options.UseForeColor = True
    Me.TileNavPane7.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.TileNavPane7.ButtonPadding = New System.Windows.Forms.Padding(12)
    Me.TileNavPane7.Buttons.Add(Me.NavButton15)
    Me.TileNavPane7.DefaultCategory.Name = "TileNavCategory7"
    Me.TileNavPane7.DefaultCategory.OptionsDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane7.DefaultCategory.OwnerCollection = Nothing
    Me.TileNavPane7.DefaultCategory.Tile.DropDownOptions.BeakColor = System.Drawing.Color.Empty
    Me.TileNavPane7.DefaultCategory.Tile.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.[Default]
    Me.TileNavPane7.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TileNavPane7.Location = New System.Drawing.Point(0, 0)
    Me.TileNavPane7.Margin = New System.Windows.Forms.Padding(0)
    Me.TileNavPane7.Name = "TileNavPane7"
    Me.TileNavPane7.OptionsPrimaryDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane7.OptionsSecondaryDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane7.Size = New System.Drawing.Size(285, 25)
    Me.TileNavPane7.TabIndex = 19
    Me.TileNavPane7.Text = "TileNavPane7"
    '
    'NavButton15
    '
    Me.NavButton15.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
    Me.NavButton15.Caption = "Close"
    Me.NavButton15.Name = "NavButton15"
    '
    'XtraTabControl2
    '
    Me.XtraTabControl2.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
    Me.XtraTabControl2.BorderStylePage = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
    Me.XtraTabControl2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.XtraTabControl2.HeaderLocation = DevExpress.XtraTab.TabHeaderLocation.Top
    Me.XtraTabControl2.HeaderOrientation = DevExpress.XtraTab.TabOrientation.Vertical
    Me.XtraTabControl2.Location = New System.Drawing.Point(15, 15)
    Me.XtraTabControl2.LookAndFeel.SkinName = "Foggy"
    Me.XtraTabControl2.LookAndFeel.UseDefaultLookAndFeel = False
    Me.XtraTabControl2.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
    Me.XtraTabControl2.Name = "XtraTabControl2"
    Me.XtraTabControl2.SelectedTabPage = Me.XtraTabPage9
    Me.XtraTabControl2.Size = New System.Drawing.Size(285, 310)
    Me.XtraTabControl2.TabIndex = 16
    Me.XtraTabControl2.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage9, Me.XtraTabPage10, Me.XtraTabPage11})
    '
    'XtraTabPage9
    '
    Me.XtraTabPage9.Controls.Add(Me.AccordionControl2)
    Me.XtraTabPage9.Name = "XtraTabPage9"
    Me.XtraTabPage9.Size = New System.Drawing.Size(259, 306)
    Me.XtraTabPage9.Text = "Glossario"
    '
    'AccordionControl2
    '
    Me.AccordionControl2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.AccordionControl2.Location = New System.Drawing.Point(0, 0)
    Me.AccordionControl2.LookAndFeel.SkinName = "Foggy"
    Me.AccordionControl2.LookAndFeel.UseDefaultLookAndFeel = False
    Me.AccordionControl2.Margin = New System.Windows.Forms.Padding(0)
    Me.AccordionControl2.Name = "AccordionControl2"
    Me.AccordionControl2.ShowFilterControl = DevExpress.XtraBars.Navigation.ShowFilterControl.Never
    Me.AccordionControl2.Size = New System.Drawing.Size(259, 306)
    Me.AccordionControl2.TabIndex = 14
    Me.AccordionControl2.Text = "AccordionControl2"
    '
    'XtraTabPage10
    '
    Me.XtraTabPage10.Controls.Add(Me.AccordionControl7)
    Me.XtraTabPage10.Name = "XtraTabPage10"
    Me.XtraTabPage10.Size = New System.Drawing.Size(259, 306)
    Me.XtraTabPage10.Text = "Tabelle"
    '
    'AccordionControl7
    '
    Me.AccordionControl7.Dock = System.Windows.Forms.DockStyle.Fill
    Me.AccordionControl7.Location = New System.Drawing.Point(0, 0)
    Me.AccordionControl7.LookAndFeel.SkinName = "Foggy"
    Me.AccordionControl7.LookAndFeel.UseDefaultLookAndFeel = False
    Me.AccordionControl7.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
    Me.AccordionControl7.Name = "AccordionControl7"
    Me.AccordionControl7.ShowFilterControl = DevExpress.XtraBars.Navigation.ShowFilterControl.Never
    Me.AccordionControl7.Size = New System.Drawing.Size(259, 306)
    Me.AccordionControl7.TabIndex = 15
    Me.AccordionControl7.Text = "AccordionControl7"
    '
    'XtraTabPage11
    '
    Me.XtraTabPage11.Controls.Add(Me.AccordionControl8)
    Me.XtraTabPage11.Name = "XtraTabPage11"
    Me.XtraTabPage11.Size = New System.Drawing.Size(259, 306)
    Me.XtraTabPage11.Text = "Frammenti"
    '
    'AccordionControl8
    '
    Me.AccordionControl8.Dock = System.Windows.Forms.DockStyle.Fill
    Me.AccordionControl8.Location = New System.Drawing.Point(0, 0)
    Me.AccordionControl8.LookAndFeel.SkinName = "Foggy"
    Me.AccordionControl8.LookAndFeel.UseDefaultLookAndFeel = False
    Me.AccordionControl8.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
    Me.AccordionControl8.Name = "AccordionControl8"
    Me.AccordionControl8.ShowFilterControl = DevExpress.XtraBars.Navigation.ShowFilterControl.Never
    Me.AccordionControl8.Size = New System.Drawing.Size(259, 306)
    Me.AccordionControl8.TabIndex = 15
    Me.AccordionControl8.Text = "AccordionControl8"
    '
    'PanelControl2
    '
    Me.PanelControl2.Controls.Add(Me.TableLayoutPanel9)
    Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PanelControl2.Location = New System.Drawing.Point(615, 15)
    Me.PanelControl2.Margin = New System.Windows.Forms.Padding(15, 0, 15, 15)
    Me.PanelControl2.Name = "PanelControl2"
    Me.PanelControl2.Size = New System.Drawing.Size(486, 310)
    Me.PanelControl2.TabIndex = 0
    '
    'TableLayoutPanel9
    '
    Me.TableLayoutPanel9.ColumnCount = 1
    Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel9.Controls.Add(Me.TileNavPane3, 0, 0)
    Me.TableLayoutPanel9.Controls.Add(Me.TableLayoutPanel10, 0, 1)
    Me.TableLayoutPanel9.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel9.Location = New System.Drawing.Point(2, 2)
    Me.TableLayoutPanel9.Margin = New System.Windows.Forms.Padding(0)
    Me.TableLayoutPanel9.Name = "TableLayoutPanel9"
    Me.TableLayoutPanel9.RowCount = 2
    Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
    Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel9.Size = New System.Drawing.Size(482, 306)
    Me.TableLayoutPanel9.TabIndex = 1
    '
    'TileNavPane3
    '
    Me.TileNavPane3.Appearance.BackColor = System.Drawing.Color.Gainsboro
    Me.TileNavPane3.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
    Me.TileNavPane3.Appearance.ForeColor = System.Drawing.Color.Black
    Me.TileNavPane3.Appearance.Options.UseBackColor = True
    Me.TileNavPane3.Appearance.Options.UseFont = True
    Me.TileNavPane3.Appearance.Options.UseForeColor = True
    Me.TileNavPane3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.TileNavPane3.ButtonPadding = New System.Windows.Forms.Padding(12)
    Me.TileNavPane3.Buttons.Add(Me.NavButton4)
    Me.TileNavPane3.Buttons.Add(Me.NavButton6)
    Me.TileNavPane3.Buttons.Add(Me.NavButton13)
    Me.TileNavPane3.DefaultCategory.Name = "TileNavCategory3"
    Me.TileNavPane3.DefaultCategory.OptionsDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane3.DefaultCategory.OwnerCollection = Nothing
    Me.TileNavPane3.DefaultCategory.Tile.DropDownOptions.BeakColor = System.Drawing.Color.Empty
    Me.TileNavPane3.DefaultCategory.Tile.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.[Default]
    Me.TileNavPane3.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TileNavPane3.Location = New System.Drawing.Point(0, 0)
    Me.TileNavPane3.Margin = New System.Windows.Forms.Padding(0)
    Me.TileNavPane3.Name = "TileNavPane3"
    Me.TileNavPane3.OptionsPrimaryDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane3.OptionsSecondaryDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane3.Size = New System.Drawing.Size(482, 25)
    Me.TileNavPane3.TabIndex = 19
    Me.TileNavPane3.Text = "TileNavPane3"
    '
    'NavButton4
    '
    Me.NavButton4.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Left
    Me.NavButton4.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
    Me.NavButton4.Appearance.Options.UseFont = True
    Me.NavButton4.Caption = "Find"
    Me.NavButton4.Name = "NavButton4"
    '
    'NavButton6
    '
    Me.NavButton6.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Left
    Me.NavButton6.Caption = "Replace"
    Me.NavButton6.Name = "NavButton6"
    '
    'NavButton13
    '
    Me.NavButton13.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
    Me.NavButton13.Caption = "Color"
    Me.NavButton13.Name = "NavButton13"
    '
    'TableLayoutPanel10
    '
    Me.TableLayoutPanel10.BackColor = System.Drawing.Color.Gainsboro
    Me.TableLayoutPanel10.ColumnCount = 2
    Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
    Me.TableLayoutPanel10.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel10.Location = New System.Drawing.Point(0, 25)
    Me.TableLayoutPanel10.Margin = New System.Windows.Forms.Padding(0)
    Me.TableLayoutPanel10.Name = "TableLayoutPanel10"
    Me.TableLayoutPanel10.RowCount = 1
    Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel10.Size = New System.Drawing.Size(482, 281)
    Me.TableLayoutPanel10.TabIndex = 0
    '
    'XtraTabPage4
    '
    Me.XtraTabPage4.Controls.Add(Me.TableLayoutPanel12)
    Me.XtraTabPage4.Name = "XtraTabPage4"
    Me.XtraTabPage4.Size = New System.Drawing.Size(1116, 340)
    Me.XtraTabPage4.Text = "Riga"
    '
    'TableLayoutPanel12
    '
    Me.TableLayoutPanel12.BackColor = System.Drawing.Color.White
    Me.TableLayoutPanel12.ColumnCount = 3
    Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
    Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
    Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel12.Controls.Add(Me.TableLayoutPanel17, 1, 1)
    Me.TableLayoutPanel12.Controls.Add(Me.XtraTabControl3, 0, 1)
    Me.TableLayoutPanel12.Controls.Add(Me.PanelControl3, 2, 1)
    Me.TableLayoutPanel12.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel12.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel12.Margin = New System.Windows.Forms.Padding(0)
    Me.TableLayoutPanel12.Name = "TableLayoutPanel12"
    Me.TableLayoutPanel12.RowCount = 2
    Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
    Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel12.Size = New System.Drawing.Size(1116, 340)
    Me.TableLayoutPanel12.TabIndex = 20
    '
    'TableLayoutPanel17
    '
    Me.TableLayoutPanel17.ColumnCount = 1
    Me.TableLayoutPanel17.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel17.Controls.Add(Me.Contenitore3, 0, 1)
    Me.TableLayoutPanel17.Controls.Add(Me.TileNavPane8, 0, 0)
    Me.TableLayoutPanel17.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel17.Location = New System.Drawing.Point(315, 15)
    Me.TableLayoutPanel17.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
    Me.TableLayoutPanel17.Name = "TableLayoutPanel17"
    Me.TableLayoutPanel17.RowCount = 2
    Me.TableLayoutPanel17.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
    Me.TableLayoutPanel17.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel17.Size = New System.Drawing.Size(285, 310)
    Me.TableLayoutPanel17.TabIndex = 17
    '
    'Contenitore3
    '
    Me.Contenitore3.AlwaysScrollActiveControlIntoView = False
    Me.Contenitore3.Appearance.BackColor = System.Drawing.Color.WhiteSmoke
    Me.Contenitore3.Appearance.Options.UseBackColor = True
    Me.Contenitore3.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Contenitore3.Location = New System.Drawing.Point(0, 25)
    Me.Contenitore3.LookAndFeel.SkinName = "Foggy"
    Me.Contenitore3.LookAndFeel.UseDefaultLookAndFeel = False
    Me.Contenitore3.Margin = New System.Windows.Forms.Padding(0)
    Me.Contenitore3.Name = "Contenitore3"
    Me.Contenitore3.Size = New System.Drawing.Size(285, 285)
    Me.Contenitore3.TabIndex = 14
    '
    'TileNavPane8
    '
    Me.TileNavPane8.Appearance.BackColor = System.Drawing.Color.Gainsboro
    Me.TileNavPane8.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
    Me.TileNavPane8.Appearance.ForeColor = System.Drawing.Color.Black
    Me.TileNavPane8.Appearance.Options.UseBackColor = True
    Me.TileNavPane8.Appearance.Options.UseFont = True
    Me.TileNavPane8.Appearance.Options.UseForeColor = True
    Me.TileNavPane8.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.TileNavPane8.ButtonPadding = New System.Windows.Forms.Padding(12)
    Me.TileNavPane8.Buttons.Add(Me.NavButton16)
    Me.TileNavPane8.DefaultCategory.Name = "TileNavCategory8"
    Me.TileNavPane8.DefaultCategory.OptionsDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane8.DefaultCategory.OwnerCollection = Nothing
    Me.TileNavPane8.DefaultCategory.Tile.DropDownOptions.BeakColor = System.Drawing.Color.Empty
    Me.TileNavPane8.DefaultCategory.Tile.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.[Default]
    Me.TileNavPane8.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TileNavPane8.Location = New System.Drawing.Point(0, 0)
    Me.TileNavPane8.Margin = New System.Windows.Forms.Padding(0)
    Me.TileNavPane8.Name = "TileNavPane8"
    Me.TileNavPane8.OptionsPrimaryDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane8.OptionsSecondaryDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane8.Size = New System.Drawing.Size(285, 25)
    Me.TileNavPane8.TabIndex = 19
    Me.TileNavPane8.Text = "TileNavPane8"
    '
    'NavButton16
    '
    Me.NavButton16.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
    Me.NavButton16.Caption = "Close"
    Me.NavButton16.Name = "NavButton16"
    '
    'XtraTabControl3
    '
    Me.XtraTabControl3.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
    Me.XtraTabControl3.BorderStylePage = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
    Me.XtraTabControl3.Dock = System.Windows.Forms.DockStyle.Fill
    Me.XtraTabControl3.HeaderLocation = DevExpress.XtraTab.TabHeaderLocation.Top
    Me.XtraTabControl3.HeaderOrientation = DevExpress.XtraTab.TabOrientation.Vertical
    Me.XtraTabControl3.Location = New System.Drawing.Point(15, 15)
    Me.XtraTabControl3.LookAndFeel.SkinName = "Foggy"
    Me.XtraTabControl3.LookAndFeel.UseDefaultLookAndFeel = False
    Me.XtraTabControl3.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
    Me.XtraTabControl3.Name = "XtraTabControl3"
    Me.XtraTabControl3.SelectedTabPage = Me.XtraTabPage12
    Me.XtraTabControl3.Size = New System.Drawing.Size(285, 310)
    Me.XtraTabControl3.TabIndex = 16
    Me.XtraTabControl3.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage12, Me.XtraTabPage13, Me.XtraTabPage14})
    '
    'XtraTabPage12
    '
    Me.XtraTabPage12.Controls.Add(Me.AccordionControl3)
    Me.XtraTabPage12.Name = "XtraTabPage12"
    Me.XtraTabPage12.Size = New System.Drawing.Size(259, 306)
    Me.XtraTabPage12.Text = "Glossario"
    '
    'AccordionControl3
    '
    Me.AccordionControl3.Dock = System.Windows.Forms.DockStyle.Fill
    Me.AccordionControl3.Location = New System.Drawing.Point(0, 0)
    Me.AccordionControl3.LookAndFeel.SkinName = "Foggy"
    Me.AccordionControl3.LookAndFeel.UseDefaultLookAndFeel = False
    Me.AccordionControl3.Margin = New System.Windows.Forms.Padding(0)
    Me.AccordionControl3.Name = "AccordionControl3"
    Me.AccordionControl3.ShowFilterControl = DevExpress.XtraBars.Navigation.ShowFilterControl.Never
    Me.AccordionControl3.Size = New System.Drawing.Size(259, 306)
    Me.AccordionControl3.TabIndex = 14
    Me.AccordionControl3.Text = "AccordionControl3"
    '
    'XtraTabPage13
    '
    Me.XtraTabPage13.Controls.Add(Me.AccordionControl9)
    Me.XtraTabPage13.Name = "XtraTabPage13"
    Me.XtraTabPage13.Size = New System.Drawing.Size(259, 306)
    Me.XtraTabPage13.Text = "Tabelle"
    '
    'AccordionControl9
    '
    Me.AccordionControl9.Dock = System.Windows.Forms.DockStyle.Fill
    Me.AccordionControl9.Location = New System.Drawing.Point(0, 0)
    Me.AccordionControl9.LookAndFeel.SkinName = "Foggy"
    Me.AccordionControl9.LookAndFeel.UseDefaultLookAndFeel = False
    Me.AccordionControl9.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
    Me.AccordionControl9.Name = "AccordionControl9"
    Me.AccordionControl9.ShowFilterControl = DevExpress.XtraBars.Navigation.ShowFilterControl.Never
    Me.AccordionControl9.Size = New System.Drawing.Size(259, 306)
    Me.AccordionControl9.TabIndex = 15
    Me.AccordionControl9.Text = "AccordionControl9"
    '
    'XtraTabPage14
    '
    Me.XtraTabPage14.Controls.Add(Me.AccordionControl10)
    Me.XtraTabPage14.Name = "XtraTabPage14"
    Me.XtraTabPage14.Size = New System.Drawing.Size(259, 306)
    Me.XtraTabPage14.Text = "Frammenti"
    '
    'AccordionControl10
    '
    Me.AccordionControl10.Dock = System.Windows.Forms.DockStyle.Fill
    Me.AccordionControl10.Location = New System.Drawing.Point(0, 0)
    Me.AccordionControl10.LookAndFeel.SkinName = "Foggy"
    Me.AccordionControl10.LookAndFeel.UseDefaultLookAndFeel = False
    Me.AccordionControl10.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
    Me.AccordionControl10.Name = "AccordionControl10"
    Me.AccordionControl10.ShowFilterControl = DevExpress.XtraBars.Navigation.ShowFilterControl.Never
    Me.AccordionControl10.Size = New System.Drawing.Size(259, 306)
    Me.AccordionControl10.TabIndex = 15
    Me.AccordionControl10.Text = "AccordionControl10"
    '
    'PanelControl3
    '
    Me.PanelControl3.Controls.Add(Me.TableLayoutPanel13)
    Me.PanelControl3.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PanelControl3.Location = New System.Drawing.Point(615, 15)
    Me.PanelControl3.Margin = New System.Windows.Forms.Padding(15, 0, 15, 15)
    Me.PanelControl3.Name = "PanelControl3"
    Me.PanelControl3.Size = New System.Drawing.Size(486, 310)
    Me.PanelControl3.TabIndex = 0
    '
    'TableLayoutPanel13
    '
    Me.TableLayoutPanel13.ColumnCount = 1
    Me.TableLayoutPanel13.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel13.Controls.Add(Me.TileNavPane5, 0, 0)
    Me.TableLayoutPanel13.Controls.Add(Me.TableLayoutPanel14, 0, 1)
    Me.TableLayoutPanel13.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel13.Location = New System.Drawing.Point(2, 2)
    Me.TableLayoutPanel13.Margin = New System.Windows.Forms.Padding(0)
    Me.TableLayoutPanel13.Name = "TableLayoutPanel13"
    Me.TableLayoutPanel13.RowCount = 2
    Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
    Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel13.Size = New System.Drawing.Size(482, 306)
    Me.TableLayoutPanel13.TabIndex = 1
    '
    'TileNavPane5
    '
    Me.TileNavPane5.Appearance.BackColor = System.Drawing.Color.Gainsboro
    Me.TileNavPane5.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
    Me.TileNavPane5.Appearance.ForeColor = System.Drawing.Color.Black
    Me.TileNavPane5.Appearance.Options.UseBackColor = True
    Me.TileNavPane5.Appearance.Options.UseFont = True
    Me.TileNavPane5.Appearance.Options.UseForeColor = True
    Me.TileNavPane5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.TileNavPane5.ButtonPadding = New System.Windows.Forms.Padding(12)
    Me.TileNavPane5.Buttons.Add(Me.NavButton9)
    Me.TileNavPane5.Buttons.Add(Me.NavButton10)
    Me.TileNavPane5.Buttons.Add(Me.NavButton14)
    Me.TileNavPane5.DefaultCategory.Name = "TileNavCategory5"
    Me.TileNavPane5.DefaultCategory.OptionsDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane5.DefaultCategory.OwnerCollection = Nothing
    Me.TileNavPane5.DefaultCategory.Tile.DropDownOptions.BeakColor = System.Drawing.Color.Empty
    Me.TileNavPane5.DefaultCategory.Tile.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.[Default]
    Me.TileNavPane5.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TileNavPane5.Location = New System.Drawing.Point(0, 0)
    Me.TileNavPane5.Margin = New System.Windows.Forms.Padding(0)
    Me.TileNavPane5.Name = "TileNavPane5"
    Me.TileNavPane5.OptionsPrimaryDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane5.OptionsSecondaryDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane5.Size = New System.Drawing.Size(482, 25)
    Me.TileNavPane5.TabIndex = 19
    Me.TileNavPane5.Text = "TileNavPane5"
    '
    'NavButton9
    '
    Me.NavButton9.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Left
    Me.NavButton9.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
    Me.NavButton9.Appearance.Options.UseFont = True
    Me.NavButton9.Caption = "Find"
    Me.NavButton9.Name = "NavButton9"
    '
    'NavButton10
    '
    Me.NavButton10.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Left
    Me.NavButton10.Caption = "Replace"
    Me.NavButton10.Name = "NavButton10"
    '
    'NavButton14
    '
    Me.NavButton14.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
    Me.NavButton14.Caption = "Color"
    Me.NavButton14.Name = "NavButton14"
    '
    'TableLayoutPanel14
    '
    Me.TableLayoutPanel14.BackColor = System.Drawing.Color.Gainsboro
    Me.TableLayoutPanel14.ColumnCount = 2
    Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
    Me.TableLayoutPanel14.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel14.Location = New System.Drawing.Point(0, 25)
    Me.TableLayoutPanel14.Margin = New System.Windows.Forms.Padding(0)
    Me.TableLayoutPanel14.Name = "TableLayoutPanel14"
    Me.TableLayoutPanel14.RowCount = 1
    Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel14.Size = New System.Drawing.Size(482, 281)
    Me.TableLayoutPanel14.TabIndex = 0
    '
    'XtraTabPage3
    '
    Me.XtraTabPage3.Controls.Add(Me.TableLayoutPanel11)
    Me.XtraTabPage3.Name = "XtraTabPage3"
    Me.XtraTabPage3.Size = New System.Drawing.Size(1116, 340)
    Me.XtraTabPage3.Text = "Test"
    '
    'TableLayoutPanel11
    '
    Me.TableLayoutPanel11.ColumnCount = 1
    Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel11.Controls.Add(Me.TileNavPane4, 0, 0)
    Me.TableLayoutPanel11.Controls.Add(Me.CReportScript1, 0, 1)
    Me.TableLayoutPanel11.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel11.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel11.Margin = New System.Windows.Forms.Padding(0)
    Me.TableLayoutPanel11.Name = "TableLayoutPanel11"
    Me.TableLayoutPanel11.RowCount = 2
    Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
    Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel11.Size = New System.Drawing.Size(1116, 340)
    Me.TableLayoutPanel11.TabIndex = 22
    '
    'TileNavPane4
    '
    Me.TileNavPane4.Appearance.BackColor = System.Drawing.Color.Gainsboro
    Me.TileNavPane4.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
    Me.TileNavPane4.Appearance.ForeColor = System.Drawing.Color.Black
    Me.TileNavPane4.Appearance.Options.UseBackColor = True
    Me.TileNavPane4.Appearance.Options.UseFont = True
    Me.TileNavPane4.Appearance.Options.UseForeColor = True
    Me.TileNavPane4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.TileNavPane4.ButtonPadding = New System.Windows.Forms.Padding(12)
    Me.TileNavPane4.Buttons.Add(Me.NavButton7)
    Me.TileNavPane4.Buttons.Add(Me.NavButton8)
    Me.TileNavPane4.DefaultCategory.Name = "TileNavCategory4"
    Me.TileNavPane4.DefaultCategory.OptionsDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane4.DefaultCategory.OwnerCollection = Nothing
    Me.TileNavPane4.DefaultCategory.Tile.DropDownOptions.BeakColor = System.Drawing.Color.Empty
    Me.TileNavPane4.DefaultCategory.Tile.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.[Default]
    Me.TileNavPane4.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TileNavPane4.Location = New System.Drawing.Point(0, 0)
    Me.TileNavPane4.Margin = New System.Windows.Forms.Padding(0)
    Me.TileNavPane4.Name = "TileNavPane4"
    Me.TileNavPane4.OptionsPrimaryDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane4.OptionsSecondaryDropDown.BackColor = System.Drawing.Color.Empty
    Me.TileNavPane4.Size = New System.Drawing.Size(1116, 25)
    Me.TileNavPane4.TabIndex = 20
    Me.TileNavPane4.Text = "TileNavPane4"
    '
    'NavButton7
    '
    Me.NavButton7.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Left
    Me.NavButton7.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
    Me.NavButton7.Appearance.Options.UseFont = True
    Me.NavButton7.Caption = "Refresh"
    Me.NavButton7.Name = "NavButton7"
    '
    'NavButton8
    '
    Me.NavButton8.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Left
    Me.NavButton8.Caption = "Run"
    Me.NavButton8.Name = "NavButton8"
    '
    'CReportScript1
    '
    Me.CReportScript1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.CReportScript1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.CReportScript1.ElencoReport = Nothing
    Me.CReportScript1.Location = New System.Drawing.Point(0, 25)
    Me.CReportScript1.Margin = New System.Windows.Forms.Padding(0)
    Me.CReportScript1.Name = "CReportScript1"
    Me.CReportScript1.ReportBase = Nothing
    Me.CReportScript1.Settaggi = Nothing
    Me.CReportScript1.Size = New System.Drawing.Size(1116, 315)
    Me.CReportScript1.TabIndex = 21
    '
    'XtraTabPage5
    '
    Me.XtraTabPage5.Controls.Add(Me.Csql1)
    Me.XtraTabPage5.Name = "XtraTabPage5"
    Me.XtraTabPage5.Size = New System.Drawing.Size(1116, 340)
    Me.XtraTabPage5.Text = "SQL"
    '
    'Csql1
    '
    Me.Csql1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Csql1.Location = New System.Drawing.Point(0, 0)
    Me.Csql1.Margin = New System.Windows.Forms.Padding(0)
    Me.Csql1.Name = "Csql1"
    Me.Csql1.Size = New System.Drawing.Size(1116, 340)
    Me.Csql1.TabIndex = 1
    '
    'BM
    '
    Me.BM.DockControls.Add(Me.barDockControlTop)
    Me.BM.DockControls.Add(Me.barDockControlBottom)
    Me.BM.DockControls.Add(Me.barDockControlLeft)
    Me.BM.DockControls.Add(Me.barDockControlRight)
    Me.BM.Form = Me
    Me.BM.MaxItemId = 0
    '
    'barDockControlTop
    '
    Me.barDockControlTop.CausesValidation = False
    Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
    Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
    Me.barDockControlTop.Size = New System.Drawing.Size(1140, 0)
    '
    'barDockControlBottom
    '
    Me.barDockControlBottom.CausesValidation = False
    Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.barDockControlBottom.Location = New System.Drawing.Point(0, 610)
    Me.barDockControlBottom.Size = New System.Drawing.Size(1140, 0)
    '
    'barDockControlLeft
    '
    Me.barDockControlLeft.CausesValidation = False
    Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
    Me.barDockControlLeft.Location = New System.Drawing.Point(0, 0)
    Me.barDockControlLeft.Size = New System.Drawing.Size(0, 610)
    '
    'barDockControlRight
    '
    Me.barDockControlRight.CausesValidation = False
    Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
    Me.barDockControlRight.Location = New System.Drawing.Point(1140, 0)
    Me.barDockControlRight.Size = New System.Drawing.Size(0, 610)
    '
    'PM
    '
    Me.PM.Manager = Me.BM
    Me.PM.Name = "PM"
    '
    'FReportScript
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(1140, 610)
    Me.Controls.Add(Me.TableLayoutPanel2)
    Me.Controls.Add(Me.barDockControlLeft)
    Me.Controls.Add(Me.barDockControlRight)
    Me.Controls.Add(Me.barDockControlBottom)
    Me.Controls.Add(Me.barDockControlTop)
    Me.LookAndFeel.UseDefaultLookAndFeel = False
    Me.Name = "FReportScript"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "FReportScript"
    Me.TableLayoutPanel2.ResumeLayout(False)
    Me.TableLayoutPanel5.ResumeLayout(False)
    CType(Me.MemoEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    Me.Panel2.ResumeLayout(False)
    Me.Panel1.ResumeLayout(False)
    Me.Panel1.PerformLayout()
    CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.XtraTabControl1.ResumeLayout(False)
    Me.XtraTabPage1.ResumeLayout(False)
    Me.TableLayoutPanel6.ResumeLayout(False)
    Me.TableLayoutPanel1.ResumeLayout(False)
    Me.TableLayoutPanel15.ResumeLayout(False)
    CType(Me.ContenitoreTAB, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ContenitoreTAB.ResumeLayout(False)
    Me.XtraTabPage6.ResumeLayout(False)
    CType(Me.AccordionControl1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.XtraTabPage7.ResumeLayout(False)
    CType(Me.AccordionControl4, System.ComponentModel.ISupportInitialize).EndInit()
    Me.XtraTabPage8.ResumeLayout(False)
    CType(Me.AccordionControl5, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.PanelControl1.ResumeLayout(False)
    Me.TableLayoutPanel4.ResumeLayout(False)
    Me.XtraTabPage2.ResumeLayout(False)
    Me.TableLayoutPanel7.ResumeLayout(False)
    Me.TableLayoutPanel8.ResumeLayout(False)
    Me.TableLayoutPanel16.ResumeLayout(False)
    CType(Me.XtraTabControl2, System.ComponentModel.ISupportInitialize).EndInit()
    Me.XtraTabControl2.ResumeLayout(False)
    Me.XtraTabPage9.ResumeLayout(False)
    CType(Me.AccordionControl2, System.ComponentModel.ISupportInitialize).EndInit()
    Me.XtraTabPage10.ResumeLayout(False)
    CType(Me.AccordionControl7, System.ComponentModel.ISupportInitialize).EndInit()
    Me.XtraTabPage11.ResumeLayout(False)
    CType(Me.AccordionControl8, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
    Me.PanelControl2.ResumeLayout(False)
    Me.TableLayoutPanel9.ResumeLayout(False)
    Me.XtraTabPage4.ResumeLayout(False)
    Me.TableLayoutPanel12.ResumeLayout(False)
    Me.TableLayoutPanel17.ResumeLayout(False)
    CType(Me.XtraTabControl3, System.ComponentModel.ISupportInitialize).EndInit()
    Me.XtraTabControl3.ResumeLayout(False)
    Me.XtraTabPage12.ResumeLayout(False)
    CType(Me.AccordionControl3, System.ComponentModel.ISupportInitialize).EndInit()
    Me.XtraTabPage13.ResumeLayout(False)
    CType(Me.AccordionControl9, System.ComponentModel.ISupportInitialize).EndInit()
    Me.XtraTabPage14.ResumeLayout(False)
    CType(Me.AccordionControl10, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).EndInit()
    Me.PanelControl3.ResumeLayout(False)
    Me.TableLayoutPanel13.ResumeLayout(False)
    Me.XtraTabPage3.ResumeLayout(False)
    Me.TableLayoutPanel11.ResumeLayout(False)
    Me.XtraTabPage5.ResumeLayout(False)
    CType(Me.BM, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.PM, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

   End Sub
End Class
