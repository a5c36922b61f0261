<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FEditorScriptLUA
    Inherits DevExpress.XtraEditors.XtraForm

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form.
    'Può essere modificata in Designer.
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FEditorScriptLUA))
        Me.TileNavPane1 = New DevExpress.XtraBars.Navigation.TileNavPane()
        Me.NavButton2 = New DevExpress.XtraBars.Navigation.NavButton()
        Me.NavButton3 = New DevExpress.XtraBars.Navigation.NavButton()
        Me.MemoEdit1 = New DevExpress.XtraEditors.MemoEdit()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SimpleButton5 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton3 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton2 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.Contenitore = New DevExpress.XtraEditors.XtraScrollableControl()
        Me.TileNavPane3 = New DevExpress.XtraBars.Navigation.TileNavPane()
        Me.NavButton8 = New DevExpress.XtraBars.Navigation.NavButton()
        Me.ContenitoreTAB = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPage3 = New DevExpress.XtraTab.XtraTabPage()
        Me.AccordionControl1 = New DevExpress.XtraBars.Navigation.AccordionControl()
        Me.XtraTabPage4 = New DevExpress.XtraTab.XtraTabPage()
        Me.AccordionControl2 = New DevExpress.XtraBars.Navigation.AccordionControl()
        Me.XtraTabPage5 = New DevExpress.XtraTab.XtraTabPage()
        Me.AccordionControl3 = New DevExpress.XtraBars.Navigation.AccordionControl()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.TileNavPane2 = New DevExpress.XtraBars.Navigation.TileNavPane()
        Me.NavButton7 = New DevExpress.XtraBars.Navigation.NavButton()
        Me.NavButton1 = New DevExpress.XtraBars.Navigation.NavButton()
        Me.NavButton5 = New DevExpress.XtraBars.Navigation.NavButton()
        Me.NavButton6 = New DevExpress.XtraBars.Navigation.NavButton()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.SimpleButton4 = New DevExpress.XtraEditors.SimpleButton()
        Me.XtraTabPage2 = New DevExpress.XtraTab.XtraTabPage()
        Me.Csql1 = New Zenrerex.CSQL()
        Me.BM = New DevExpress.XtraBars.BarManager(Me.components)
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.PM = New DevExpress.XtraBars.PopupMenu(Me.components)
        CType(Me.MemoEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl1.SuspendLayout()
        Me.XtraTabPage1.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        CType(Me.ContenitoreTAB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContenitoreTAB.SuspendLayout()
        Me.XtraTabPage3.SuspendLayout()
        CType(Me.AccordionControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabPage4.SuspendLayout()
        CType(Me.AccordionControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabPage5.SuspendLayout()
        CType(Me.AccordionControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.XtraTabPage2.SuspendLayout()
        CType(Me.BM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.TileNavPane1.Location = New System.Drawing.Point(0, 574)
        Me.TileNavPane1.Margin = New System.Windows.Forms.Padding(0)
        Me.TileNavPane1.Name = "TileNavPane1"
        Me.TileNavPane1.OptionsPrimaryDropDown.BackColor = System.Drawing.Color.Empty
        Me.TileNavPane1.OptionsSecondaryDropDown.BackColor = System.Drawing.Color.Empty
        Me.TileNavPane1.Size = New System.Drawing.Size(1213, 25)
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
        Me.NavButton3.Caption = "NO Script [SU]"
        Me.NavButton3.Name = "NavButton3"
        Me.NavButton3.Visible = False
        '
        'MemoEdit1
        '
        Me.MemoEdit1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MemoEdit1.Location = New System.Drawing.Point(15, 0)
        Me.MemoEdit1.Margin = New System.Windows.Forms.Padding(15, 0, 5, 15)
        Me.MemoEdit1.Name = "MemoEdit1"
        Me.MemoEdit1.Properties.Appearance.BackColor = System.Drawing.Color.Gainsboro
        Me.MemoEdit1.Properties.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MemoEdit1.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.MemoEdit1.Properties.Appearance.Options.UseBackColor = True
        Me.MemoEdit1.Properties.Appearance.Options.UseFont = True
        Me.MemoEdit1.Properties.Appearance.Options.UseForeColor = True
        Me.MemoEdit1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat
        Me.MemoEdit1.Properties.ReadOnly = True
        Me.MemoEdit1.Size = New System.Drawing.Size(1134, 135)
        Me.MemoEdit1.TabIndex = 16
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.TileNavPane1, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.XtraTabControl1, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(1213, 599)
        Me.TableLayoutPanel2.TabIndex = 9
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.SimpleButton5)
        Me.Panel1.Controls.Add(Me.SimpleButton3)
        Me.Panel1.Controls.Add(Me.SimpleButton2)
        Me.Panel1.Controls.Add(Me.SimpleButton1)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1213, 50)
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
        Me.SimpleButton5.Location = New System.Drawing.Point(928, 8)
        Me.SimpleButton5.LookAndFeel.SkinName = "Foggy"
        Me.SimpleButton5.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.SimpleButton5.LookAndFeel.UseDefaultLookAndFeel = False
        Me.SimpleButton5.Name = "SimpleButton5"
        Me.SimpleButton5.Size = New System.Drawing.Size(85, 32)
        Me.SimpleButton5.TabIndex = 9
        Me.SimpleButton5.Text = "Guida"
        '
        'SimpleButton3
        '
        Me.SimpleButton3.AllowFocus = False
        Me.SimpleButton3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SimpleButton3.Appearance.BackColor = System.Drawing.Color.Tomato
        Me.SimpleButton3.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.SimpleButton3.Appearance.ForeColor = System.Drawing.Color.White
        Me.SimpleButton3.Appearance.Options.UseBackColor = True
        Me.SimpleButton3.Appearance.Options.UseFont = True
        Me.SimpleButton3.Appearance.Options.UseForeColor = True
        Me.SimpleButton3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleButton3.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.SimpleButton3.Location = New System.Drawing.Point(837, 8)
        Me.SimpleButton3.LookAndFeel.SkinName = "Foggy"
        Me.SimpleButton3.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.SimpleButton3.LookAndFeel.UseDefaultLookAndFeel = False
        Me.SimpleButton3.Name = "SimpleButton3"
        Me.SimpleButton3.Size = New System.Drawing.Size(85, 32)
        Me.SimpleButton3.TabIndex = 7
        Me.SimpleButton3.Text = "RUN"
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
        Me.SimpleButton2.Location = New System.Drawing.Point(1019, 9)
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
        Me.SimpleButton1.Location = New System.Drawing.Point(1110, 9)
        Me.SimpleButton1.LookAndFeel.SkinName = "Foggy"
        Me.SimpleButton1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.SimpleButton1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(88, 32)
        Me.SimpleButton1.TabIndex = 5
        Me.SimpleButton1.Text = "Azioni"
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
        'XtraTabControl1
        '
        Me.XtraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraTabControl1.Location = New System.Drawing.Point(3, 53)
        Me.XtraTabControl1.LookAndFeel.SkinName = "Foggy"
        Me.XtraTabControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.XtraTabPage1
        Me.XtraTabControl1.Size = New System.Drawing.Size(1207, 518)
        Me.XtraTabControl1.TabIndex = 19
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage1, Me.XtraTabPage2})
        '
        'XtraTabPage1
        '
        Me.XtraTabPage1.Controls.Add(Me.TableLayoutPanel6)
        Me.XtraTabPage1.Name = "XtraTabPage1"
        Me.XtraTabPage1.Size = New System.Drawing.Size(1203, 493)
        Me.XtraTabPage1.Text = "Script"
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 1
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.TableLayoutPanel1, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.TableLayoutPanel5, 0, 1)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel6.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 2
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(1203, 493)
        Me.TableLayoutPanel6.TabIndex = 0
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel7, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ContenitoreTAB, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.PanelControl1, 2, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1203, 343)
        Me.TableLayoutPanel1.TabIndex = 19
        '
        'TableLayoutPanel7
        '
        Me.TableLayoutPanel7.ColumnCount = 1
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel7.Controls.Add(Me.Contenitore, 0, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.TileNavPane3, 0, 0)
        Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(315, 15)
        Me.TableLayoutPanel7.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 2
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(285, 313)
        Me.TableLayoutPanel7.TabIndex = 16
        '
        'Contenitore
        '
        Me.Contenitore.AlwaysScrollActiveControlIntoView = False
        Me.Contenitore.Appearance.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Contenitore.Appearance.Options.UseBackColor = True
        Me.Contenitore.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Contenitore.Location = New System.Drawing.Point(0, 25)
        Me.Contenitore.LookAndFeel.SkinName = "Foggy"
        Me.Contenitore.LookAndFeel.UseDefaultLookAndFeel = False
        Me.Contenitore.Margin = New System.Windows.Forms.Padding(0)
        Me.Contenitore.Name = "Contenitore"
        Me.Contenitore.Size = New System.Drawing.Size(285, 288)
        Me.Contenitore.TabIndex = 14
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
        Me.TileNavPane3.Buttons.Add(Me.NavButton8)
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
        Me.TileNavPane3.Size = New System.Drawing.Size(285, 25)
        Me.TileNavPane3.TabIndex = 19
        Me.TileNavPane3.Text = "TileNavPane3"
        '
        'NavButton8
        '
        Me.NavButton8.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
        Me.NavButton8.Caption = "Close"
        Me.NavButton8.Name = "NavButton8"
        '
        'ContenitoreTAB
        '
        Me.ContenitoreTAB.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.ContenitoreTAB.BorderStylePage = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.ContenitoreTAB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContenitoreTAB.HeaderLocation = DevExpress.XtraTab.TabHeaderLocation.Left
        Me.ContenitoreTAB.HeaderOrientation = DevExpress.XtraTab.TabOrientation.Vertical
        Me.ContenitoreTAB.Location = New System.Drawing.Point(15, 15)
        Me.ContenitoreTAB.LookAndFeel.SkinName = "Foggy"
        Me.ContenitoreTAB.LookAndFeel.UseDefaultLookAndFeel = False
        Me.ContenitoreTAB.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
        Me.ContenitoreTAB.Name = "ContenitoreTAB"
        Me.ContenitoreTAB.SelectedTabPage = Me.XtraTabPage3
        Me.ContenitoreTAB.Size = New System.Drawing.Size(285, 313)
        Me.ContenitoreTAB.TabIndex = 15
        Me.ContenitoreTAB.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage3, Me.XtraTabPage4, Me.XtraTabPage5})
        '
        'XtraTabPage3
        '
        Me.XtraTabPage3.Controls.Add(Me.AccordionControl1)
        Me.XtraTabPage3.Name = "XtraTabPage3"
        Me.XtraTabPage3.Size = New System.Drawing.Size(259, 309)
        Me.XtraTabPage3.Text = "Glossario"
        '
        'AccordionControl1
        '
        Me.AccordionControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AccordionControl1.Location = New System.Drawing.Point(0, 0)
        Me.AccordionControl1.LookAndFeel.SkinName = "Foggy"
        Me.AccordionControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.AccordionControl1.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
        Me.AccordionControl1.Name = "AccordionControl1"
        Me.AccordionControl1.ShowFilterControl = DevExpress.XtraBars.Navigation.ShowFilterControl.Auto
        Me.AccordionControl1.Size = New System.Drawing.Size(259, 309)
        Me.AccordionControl1.TabIndex = 14
        Me.AccordionControl1.Text = "AccordionControl1"
        '
        'XtraTabPage4
        '
        Me.XtraTabPage4.Controls.Add(Me.AccordionControl2)
        Me.XtraTabPage4.Name = "XtraTabPage4"
        Me.XtraTabPage4.Size = New System.Drawing.Size(259, 309)
        Me.XtraTabPage4.Text = "Tabelle"
        '
        'AccordionControl2
        '
        Me.AccordionControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AccordionControl2.Location = New System.Drawing.Point(0, 0)
        Me.AccordionControl2.LookAndFeel.SkinName = "Foggy"
        Me.AccordionControl2.LookAndFeel.UseDefaultLookAndFeel = False
        Me.AccordionControl2.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
        Me.AccordionControl2.Name = "AccordionControl2"
        Me.AccordionControl2.ShowFilterControl = DevExpress.XtraBars.Navigation.ShowFilterControl.Auto
        Me.AccordionControl2.Size = New System.Drawing.Size(259, 309)
        Me.AccordionControl2.TabIndex = 15
        Me.AccordionControl2.Text = "AccordionControl2"
        '
        'XtraTabPage5
        '
        Me.XtraTabPage5.Controls.Add(Me.AccordionControl3)
        Me.XtraTabPage5.Name = "XtraTabPage5"
        Me.XtraTabPage5.Size = New System.Drawing.Size(259, 309)
        Me.XtraTabPage5.Text = "Frammenti"
        '
        'AccordionControl3
        '
        Me.AccordionControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AccordionControl3.Location = New System.Drawing.Point(0, 0)
        Me.AccordionControl3.LookAndFeel.SkinName = "Foggy"
        Me.AccordionControl3.LookAndFeel.UseDefaultLookAndFeel = False
        Me.AccordionControl3.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
        Me.AccordionControl3.Name = "AccordionControl3"
        Me.AccordionControl3.ShowFilterControl = DevExpress.XtraBars.Navigation.ShowFilterControl.Auto
        Me.AccordionControl3.Size = New System.Drawing.Size(259, 309)
        Me.AccordionControl3.TabIndex = 15
        Me.AccordionControl3.Text = "AccordionControl3"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.TableLayoutPanel4)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(615, 15)
        Me.PanelControl1.Margin = New System.Windows.Forms.Padding(15, 0, 15, 15)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(573, 313)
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
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(569, 309)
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
        Me.TileNavPane2.Buttons.Add(Me.NavButton7)
        Me.TileNavPane2.Buttons.Add(Me.NavButton1)
        Me.TileNavPane2.Buttons.Add(Me.NavButton5)
        Me.TileNavPane2.Buttons.Add(Me.NavButton6)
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
        Me.TileNavPane2.Size = New System.Drawing.Size(569, 25)
        Me.TileNavPane2.TabIndex = 19
        Me.TileNavPane2.Text = "TileNavPane2"
        '
        'NavButton7
        '
        Me.NavButton7.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Left
        Me.NavButton7.Caption = "Help"
        Me.NavButton7.Name = "NavButton7"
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
        'NavButton6
        '
        Me.NavButton6.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
        Me.NavButton6.Caption = "Color"
        Me.NavButton6.Name = "NavButton6"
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
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(569, 284)
        Me.TableLayoutPanel3.TabIndex = 0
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
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(0, 343)
        Me.TableLayoutPanel5.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(1203, 150)
        Me.TableLayoutPanel5.TabIndex = 20
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.Controls.Add(Me.SimpleButton4)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(1154, 0)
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
        Me.SimpleButton4.Location = New System.Drawing.Point(4, 3)
        Me.SimpleButton4.LookAndFeel.SkinName = "Foggy"
        Me.SimpleButton4.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.SimpleButton4.LookAndFeel.UseDefaultLookAndFeel = False
        Me.SimpleButton4.Name = "SimpleButton4"
        Me.SimpleButton4.Size = New System.Drawing.Size(30, 30)
        Me.SimpleButton4.TabIndex = 8
        Me.SimpleButton4.Text = "X"
        '
        'XtraTabPage2
        '
        Me.XtraTabPage2.Controls.Add(Me.Csql1)
        Me.XtraTabPage2.Name = "XtraTabPage2"
        Me.XtraTabPage2.Size = New System.Drawing.Size(1203, 493)
        Me.XtraTabPage2.Text = "SQL"
        '
        'Csql1
        '
        Me.Csql1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Csql1.Location = New System.Drawing.Point(0, 0)
        Me.Csql1.Margin = New System.Windows.Forms.Padding(0)
        Me.Csql1.Name = "Csql1"
        Me.Csql1.Size = New System.Drawing.Size(1203, 493)
        Me.Csql1.TabIndex = 0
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
        Me.barDockControlTop.Size = New System.Drawing.Size(1213, 0)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 599)
        Me.barDockControlBottom.Size = New System.Drawing.Size(1213, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 599)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(1213, 0)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 599)
        '
        'PM
        '
        Me.PM.Manager = Me.BM
        Me.PM.Name = "PM"
        '
        'FEditorScriptLUA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1213, 599)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.LookAndFeel.UseDefaultLookAndFeel = False
        Me.Name = "FEditorScriptLUA"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Script LUA"
        CType(Me.MemoEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.XtraTabPage1.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel7.ResumeLayout(False)
        CType(Me.ContenitoreTAB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContenitoreTAB.ResumeLayout(False)
        Me.XtraTabPage3.ResumeLayout(False)
        CType(Me.AccordionControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabPage4.ResumeLayout(False)
        CType(Me.AccordionControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabPage5.ResumeLayout(False)
        CType(Me.AccordionControl3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.XtraTabPage2.ResumeLayout(False)
        CType(Me.BM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MemoEdit1 As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents TileNavPane1 As DevExpress.XtraBars.Navigation.TileNavPane
    Friend WithEvents NavButton2 As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents SimpleButton3 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton2 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents NavButton3 As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents BM As DevExpress.XtraBars.BarManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents PM As DevExpress.XtraBars.PopupMenu
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents TileNavPane2 As DevExpress.XtraBars.Navigation.TileNavPane
    Friend WithEvents NavButton1 As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents NavButton5 As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents TableLayoutPanel5 As TableLayoutPanel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents SimpleButton4 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents TableLayoutPanel6 As TableLayoutPanel
    Friend WithEvents XtraTabPage2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents Csql1 As CSQL
    Friend WithEvents SimpleButton5 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ContenitoreTAB As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage3 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents AccordionControl1 As DevExpress.XtraBars.Navigation.AccordionControl
    Friend WithEvents XtraTabPage4 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents AccordionControl2 As DevExpress.XtraBars.Navigation.AccordionControl
    Friend WithEvents XtraTabPage5 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents AccordionControl3 As DevExpress.XtraBars.Navigation.AccordionControl
    Friend WithEvents NavButton6 As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents TableLayoutPanel7 As TableLayoutPanel
    Friend WithEvents TileNavPane3 As DevExpress.XtraBars.Navigation.TileNavPane
    Friend WithEvents NavButton8 As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents Contenitore As DevExpress.XtraEditors.XtraScrollableControl
    Friend WithEvents NavButton7 As DevExpress.XtraBars.Navigation.NavButton
End Class
