<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FSplash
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FSplash))
		Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject5 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject6 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject7 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject8 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject9 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject10 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject11 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject12 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject13 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject14 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject15 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject16 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject17 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject18 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject19 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject20 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject21 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject22 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject23 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Dim SerializableAppearanceObject24 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
		Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
		Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.TextEdit4 = New DevExpress.XtraEditors.ButtonEdit()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.LookUpEdit1 = New DevExpress.XtraEditors.LookUpEdit()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
		Me.SimpleButton4 = New DevExpress.XtraEditors.SimpleButton()
		Me.TextEdit3 = New DevExpress.XtraEditors.TextEdit()
		Me.TextEdit1 = New DevExpress.XtraEditors.ComboBoxEdit()
		Me.TextEdit2 = New DevExpress.XtraEditors.ComboBoxEdit()
		Me.PictureBox1 = New System.Windows.Forms.PictureBox()
		Me.XtraTabPage2 = New DevExpress.XtraTab.XtraTabPage()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.SimpleButton2 = New DevExpress.XtraEditors.SimpleButton()
		Me.SimpleButton3 = New DevExpress.XtraEditors.SimpleButton()
		Me.TextEdit5 = New DevExpress.XtraEditors.TextEdit()
		Me.TextEdit6 = New DevExpress.XtraEditors.TextEdit()
		Me.PictureBox2 = New System.Windows.Forms.PictureBox()
		Me.TileNavPane1 = New DevExpress.XtraBars.Navigation.TileNavPane()
		Me.NavButton2 = New DevExpress.XtraBars.Navigation.NavButton()
		Me.NavButton3 = New DevExpress.XtraBars.Navigation.NavButton()
		Me.NavButton4 = New DevExpress.XtraBars.Navigation.NavButton()
		Me.NavButton6 = New DevExpress.XtraBars.Navigation.NavButton()
		Me.NavButton5 = New DevExpress.XtraBars.Navigation.NavButton()
		Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
		Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), True, True)
		Me.SplashScreenManager2 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), True, True)
		CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.XtraTabControl1.SuspendLayout()
		Me.XtraTabPage1.SuspendLayout()
		CType(Me.TextEdit4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LookUpEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.TextEdit3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.TextEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.XtraTabPage2.SuspendLayout()
		CType(Me.TextEdit5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.TextEdit6.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TableLayoutPanel1.SuspendLayout()
		Me.SuspendLayout()
		'
		'XtraTabControl1
		'
		Me.XtraTabControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
		Me.XtraTabControl1.BorderStylePage = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
		Me.XtraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.XtraTabControl1.Location = New System.Drawing.Point(0, 0)
		Me.XtraTabControl1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
		Me.XtraTabControl1.LookAndFeel.UseDefaultLookAndFeel = False
		Me.XtraTabControl1.Margin = New System.Windows.Forms.Padding(0)
		Me.XtraTabControl1.Name = "XtraTabControl1"
		Me.XtraTabControl1.SelectedTabPage = Me.XtraTabPage1
		Me.XtraTabControl1.Size = New System.Drawing.Size(623, 414)
		Me.XtraTabControl1.TabIndex = 0
		Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage1, Me.XtraTabPage2})
		'
		'XtraTabPage1
		'
		Me.XtraTabPage1.Controls.Add(Me.Label10)
		Me.XtraTabPage1.Controls.Add(Me.TextEdit4)
		Me.XtraTabPage1.Controls.Add(Me.Label9)
		Me.XtraTabPage1.Controls.Add(Me.LookUpEdit1)
		Me.XtraTabPage1.Controls.Add(Me.Label8)
		Me.XtraTabPage1.Controls.Add(Me.Label7)
		Me.XtraTabPage1.Controls.Add(Me.Label1)
		Me.XtraTabPage1.Controls.Add(Me.Label5)
		Me.XtraTabPage1.Controls.Add(Me.Label4)
		Me.XtraTabPage1.Controls.Add(Me.Label3)
		Me.XtraTabPage1.Controls.Add(Me.Label2)
		Me.XtraTabPage1.Controls.Add(Me.SimpleButton1)
		Me.XtraTabPage1.Controls.Add(Me.SimpleButton4)
		Me.XtraTabPage1.Controls.Add(Me.TextEdit3)
		Me.XtraTabPage1.Controls.Add(Me.TextEdit1)
		Me.XtraTabPage1.Controls.Add(Me.TextEdit2)
		Me.XtraTabPage1.Controls.Add(Me.PictureBox1)
		Me.XtraTabPage1.Name = "XtraTabPage1"
		Me.XtraTabPage1.Size = New System.Drawing.Size(623, 392)
		Me.XtraTabPage1.Text = "XtraTabPage1"
		'
		'Label10
		'
		Me.Label10.BackColor = System.Drawing.Color.Transparent
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Hand
		Me.Label10.Font = New System.Drawing.Font("Calibri", 11.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.Location = New System.Drawing.Point(380, 75)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(195, 18)
		Me.Label10.TabIndex = 22
		Me.Label10.Text = "Scarica le altre versioni"
		Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'TextEdit4
		'
		Me.TextEdit4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TextEdit4.Location = New System.Drawing.Point(383, 266)
		Me.TextEdit4.Margin = New System.Windows.Forms.Padding(10)
		Me.TextEdit4.Name = "TextEdit4"
		Me.TextEdit4.Properties.Appearance.Font = New System.Drawing.Font("Calibri", 10.0!)
		Me.TextEdit4.Properties.Appearance.Options.UseFont = True
		Me.TextEdit4.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, CType(resources.GetObject("TextEdit4.Properties.Buttons"), System.Drawing.Image), New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, "", Nothing, Nothing, True), New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, CType(resources.GetObject("TextEdit4.Properties.Buttons1"), System.Drawing.Image), New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject5, SerializableAppearanceObject6, SerializableAppearanceObject7, SerializableAppearanceObject8, "", Nothing, Nothing, True)})
		Me.TextEdit4.Properties.LookAndFeel.SkinName = "Foggy"
		Me.TextEdit4.Properties.LookAndFeel.UseDefaultLookAndFeel = False
		Me.TextEdit4.Properties.UseSystemPasswordChar = True
		Me.TextEdit4.Size = New System.Drawing.Size(195, 22)
		Me.TextEdit4.TabIndex = 9
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.Color.Transparent
		Me.Label9.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label9.Location = New System.Drawing.Point(383, 334)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(195, 18)
		Me.Label9.TabIndex = 21
		Me.Label9.Text = "Created with Zenrerex"
		Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.Label9.Visible = False
		'
		'LookUpEdit1
		'
		Me.LookUpEdit1.Location = New System.Drawing.Point(383, 167)
		Me.LookUpEdit1.Name = "LookUpEdit1"
		Me.LookUpEdit1.Properties.Appearance.Font = New System.Drawing.Font("Calibri", 10.0!)
		Me.LookUpEdit1.Properties.Appearance.Options.UseFont = True
		Me.LookUpEdit1.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
		Me.LookUpEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo), New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, CType(resources.GetObject("LookUpEdit1.Properties.Buttons"), System.Drawing.Image), New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject9, SerializableAppearanceObject10, SerializableAppearanceObject11, SerializableAppearanceObject12, "", Nothing, Nothing, True)})
		Me.LookUpEdit1.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("tipo", 35, "Tipo"), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("nome", 120, "Nome"), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("tipodb", "Tipo DB")})
		Me.LookUpEdit1.Properties.LookAndFeel.SkinName = "Foggy"
		Me.LookUpEdit1.Properties.LookAndFeel.UseDefaultLookAndFeel = False
		Me.LookUpEdit1.Size = New System.Drawing.Size(195, 22)
		Me.LookUpEdit1.TabIndex = 20
		'
		'Label8
		'
		Me.Label8.AutoEllipsis = True
		Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(75, Byte), Integer))
		Me.Label8.Font = New System.Drawing.Font("Calibri", 12.0!)
		Me.Label8.ForeColor = System.Drawing.Color.White
		Me.Label8.Location = New System.Drawing.Point(68, 167)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(231, 204)
		Me.Label8.TabIndex = 19
		Me.Label8.Text = "Dati di Accesso"
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.Label8.Visible = False
		'
		'Label7
		'
		Me.Label7.AutoEllipsis = True
		Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(75, Byte), Integer))
		Me.Label7.Font = New System.Drawing.Font("Calibri", 15.0!, System.Drawing.FontStyle.Bold)
		Me.Label7.ForeColor = System.Drawing.Color.White
		Me.Label7.Location = New System.Drawing.Point(137, 124)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(162, 30)
		Me.Label7.TabIndex = 18
		Me.Label7.Text = "Dati di Accesso"
		Me.Label7.Visible = False
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.Black
		Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!)
		Me.Label1.ForeColor = System.Drawing.Color.White
		Me.Label1.Location = New System.Drawing.Point(350, 56)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(260, 15)
		Me.Label1.TabIndex = 17
		Me.Label1.Text = "Account"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.Location = New System.Drawing.Point(383, 243)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(67, 18)
		Me.Label5.TabIndex = 16
		Me.Label5.Text = "Password"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.Location = New System.Drawing.Point(383, 196)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(72, 18)
		Me.Label4.TabIndex = 15
		Me.Label4.Text = "Username"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.Location = New System.Drawing.Point(383, 145)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(65, 18)
		Me.Label3.TabIndex = 14
		Me.Label3.Text = "Database"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.Color.Transparent
		Me.Label2.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.Location = New System.Drawing.Point(383, 96)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(58, 18)
		Me.Label2.TabIndex = 13
		Me.Label2.Text = "Account"
		Me.Label2.Visible = False
		'
		'SimpleButton1
		'
		Me.SimpleButton1.AllowFocus = False
		Me.SimpleButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.SimpleButton1.Appearance.BackColor = System.Drawing.Color.IndianRed
		Me.SimpleButton1.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
		Me.SimpleButton1.Appearance.ForeColor = System.Drawing.Color.White
		Me.SimpleButton1.Appearance.Options.UseBackColor = True
		Me.SimpleButton1.Appearance.Options.UseFont = True
		Me.SimpleButton1.Appearance.Options.UseForeColor = True
		Me.SimpleButton1.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleButton1.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleLeft
		Me.SimpleButton1.Location = New System.Drawing.Point(488, 299)
		Me.SimpleButton1.LookAndFeel.SkinName = "Foggy"
		Me.SimpleButton1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
		Me.SimpleButton1.LookAndFeel.UseDefaultLookAndFeel = False
		Me.SimpleButton1.Margin = New System.Windows.Forms.Padding(7, 7, 15, 15)
		Me.SimpleButton1.Name = "SimpleButton1"
		Me.SimpleButton1.Size = New System.Drawing.Size(90, 32)
		Me.SimpleButton1.TabIndex = 11
		Me.SimpleButton1.Text = "Chiudi"
		'
		'SimpleButton4
		'
		Me.SimpleButton4.AllowFocus = False
		Me.SimpleButton4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.SimpleButton4.Appearance.BackColor = System.Drawing.Color.SteelBlue
		Me.SimpleButton4.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
		Me.SimpleButton4.Appearance.ForeColor = System.Drawing.Color.White
		Me.SimpleButton4.Appearance.Options.UseBackColor = True
		Me.SimpleButton4.Appearance.Options.UseFont = True
		Me.SimpleButton4.Appearance.Options.UseForeColor = True
		Me.SimpleButton4.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleButton4.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleLeft
		Me.SimpleButton4.Location = New System.Drawing.Point(383, 299)
		Me.SimpleButton4.LookAndFeel.SkinName = "Foggy"
		Me.SimpleButton4.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
		Me.SimpleButton4.LookAndFeel.UseDefaultLookAndFeel = False
		Me.SimpleButton4.Margin = New System.Windows.Forms.Padding(7, 7, 15, 15)
		Me.SimpleButton4.Name = "SimpleButton4"
		Me.SimpleButton4.Size = New System.Drawing.Size(90, 32)
		Me.SimpleButton4.TabIndex = 10
		Me.SimpleButton4.Text = "OK"
		'
		'TextEdit3
		'
		Me.TextEdit3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TextEdit3.Location = New System.Drawing.Point(383, 216)
		Me.TextEdit3.Margin = New System.Windows.Forms.Padding(10)
		Me.TextEdit3.Name = "TextEdit3"
		Me.TextEdit3.Properties.Appearance.Font = New System.Drawing.Font("Calibri", 10.0!)
		Me.TextEdit3.Properties.Appearance.Options.UseFont = True
		Me.TextEdit3.Properties.LookAndFeel.SkinName = "Foggy"
		Me.TextEdit3.Properties.LookAndFeel.UseDefaultLookAndFeel = False
		Me.TextEdit3.Size = New System.Drawing.Size(195, 22)
		Me.TextEdit3.TabIndex = 7
		'
		'TextEdit1
		'
		Me.TextEdit1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TextEdit1.Location = New System.Drawing.Point(383, 116)
		Me.TextEdit1.Margin = New System.Windows.Forms.Padding(10)
		Me.TextEdit1.Name = "TextEdit1"
		Me.TextEdit1.Properties.Appearance.Font = New System.Drawing.Font("Calibri", 10.0!)
		Me.TextEdit1.Properties.Appearance.Options.UseFont = True
		Me.TextEdit1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
		Me.TextEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo), New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject13, SerializableAppearanceObject14, SerializableAppearanceObject15, SerializableAppearanceObject16, "", Nothing, Nothing, True)})
		Me.TextEdit1.Properties.LookAndFeel.SkinName = "Foggy"
		Me.TextEdit1.Properties.LookAndFeel.UseDefaultLookAndFeel = False
		Me.TextEdit1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
		Me.TextEdit1.Size = New System.Drawing.Size(195, 20)
		Me.TextEdit1.TabIndex = 3
		'
		'TextEdit2
		'
		Me.TextEdit2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TextEdit2.Location = New System.Drawing.Point(383, 362)
		Me.TextEdit2.Margin = New System.Windows.Forms.Padding(10)
		Me.TextEdit2.Name = "TextEdit2"
		Me.TextEdit2.Properties.Appearance.Font = New System.Drawing.Font("Calibri", 10.0!)
		Me.TextEdit2.Properties.Appearance.Options.UseFont = True
		Me.TextEdit2.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
		Me.TextEdit2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo), New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, CType(resources.GetObject("TextEdit2.Properties.Buttons"), System.Drawing.Image), New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject17, SerializableAppearanceObject18, SerializableAppearanceObject19, SerializableAppearanceObject20, "", Nothing, Nothing, True), New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject21, SerializableAppearanceObject22, SerializableAppearanceObject23, SerializableAppearanceObject24, "", Nothing, Nothing, True)})
		Me.TextEdit2.Properties.LookAndFeel.SkinName = "Foggy"
		Me.TextEdit2.Properties.LookAndFeel.UseDefaultLookAndFeel = False
		Me.TextEdit2.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
		Me.TextEdit2.Size = New System.Drawing.Size(195, 20)
		Me.TextEdit2.TabIndex = 5
		Me.TextEdit2.Visible = False
		'
		'PictureBox1
		'
		Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
		Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PictureBox1.Image = My.Resources.bg_splash
		Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
		Me.PictureBox1.Margin = New System.Windows.Forms.Padding(0)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Size = New System.Drawing.Size(623, 392)
		Me.PictureBox1.TabIndex = 12
		Me.PictureBox1.TabStop = False
		'
		'XtraTabPage2
		'
		Me.XtraTabPage2.Controls.Add(Me.Label6)
		Me.XtraTabPage2.Controls.Add(Me.SimpleButton2)
		Me.XtraTabPage2.Controls.Add(Me.SimpleButton3)
		Me.XtraTabPage2.Controls.Add(Me.TextEdit5)
		Me.XtraTabPage2.Controls.Add(Me.TextEdit6)
		Me.XtraTabPage2.Controls.Add(Me.PictureBox2)
		Me.XtraTabPage2.Name = "XtraTabPage2"
		Me.XtraTabPage2.Size = New System.Drawing.Size(623, 392)
		Me.XtraTabPage2.Text = "XtraTabPage2"
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(86, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(101, Byte), Integer))
		Me.Label6.Font = New System.Drawing.Font("Arial", 9.0!)
		Me.Label6.ForeColor = System.Drawing.Color.White
		Me.Label6.Location = New System.Drawing.Point(350, 50)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(261, 15)
		Me.Label6.TabIndex = 18
		Me.Label6.Text = "Account"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'SimpleButton2
		'
		Me.SimpleButton2.AllowFocus = False
		Me.SimpleButton2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.SimpleButton2.Appearance.BackColor = System.Drawing.Color.IndianRed
		Me.SimpleButton2.Appearance.Font = New System.Drawing.Font("Arial", 10.0!)
		Me.SimpleButton2.Appearance.ForeColor = System.Drawing.Color.White
		Me.SimpleButton2.Appearance.Options.UseBackColor = True
		Me.SimpleButton2.Appearance.Options.UseFont = True
		Me.SimpleButton2.Appearance.Options.UseForeColor = True
		Me.SimpleButton2.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleButton2.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleLeft
		Me.SimpleButton2.Location = New System.Drawing.Point(488, 299)
		Me.SimpleButton2.LookAndFeel.SkinName = "Foggy"
		Me.SimpleButton2.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
		Me.SimpleButton2.LookAndFeel.UseDefaultLookAndFeel = False
		Me.SimpleButton2.Margin = New System.Windows.Forms.Padding(7, 7, 15, 15)
		Me.SimpleButton2.Name = "SimpleButton2"
		Me.SimpleButton2.Size = New System.Drawing.Size(90, 32)
		Me.SimpleButton2.TabIndex = 15
		Me.SimpleButton2.Text = "Annulla"
		'
		'SimpleButton3
		'
		Me.SimpleButton3.AllowFocus = False
		Me.SimpleButton3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.SimpleButton3.Appearance.BackColor = System.Drawing.Color.SkyBlue
		Me.SimpleButton3.Appearance.Font = New System.Drawing.Font("Arial", 10.0!)
		Me.SimpleButton3.Appearance.ForeColor = System.Drawing.Color.White
		Me.SimpleButton3.Appearance.Options.UseBackColor = True
		Me.SimpleButton3.Appearance.Options.UseFont = True
		Me.SimpleButton3.Appearance.Options.UseForeColor = True
		Me.SimpleButton3.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleButton3.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleLeft
		Me.SimpleButton3.Location = New System.Drawing.Point(383, 299)
		Me.SimpleButton3.LookAndFeel.SkinName = "Foggy"
		Me.SimpleButton3.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
		Me.SimpleButton3.LookAndFeel.UseDefaultLookAndFeel = False
		Me.SimpleButton3.Margin = New System.Windows.Forms.Padding(7, 7, 15, 15)
		Me.SimpleButton3.Name = "SimpleButton3"
		Me.SimpleButton3.Size = New System.Drawing.Size(90, 32)
		Me.SimpleButton3.TabIndex = 14
		Me.SimpleButton3.Text = "Aggiungi"
		'
		'TextEdit5
		'
		Me.TextEdit5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TextEdit5.Location = New System.Drawing.Point(383, 263)
		Me.TextEdit5.Margin = New System.Windows.Forms.Padding(10)
		Me.TextEdit5.Name = "TextEdit5"
		Me.TextEdit5.Properties.Appearance.Font = New System.Drawing.Font("Arial", 10.0!)
		Me.TextEdit5.Properties.Appearance.Options.UseFont = True
		Me.TextEdit5.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
		Me.TextEdit5.Properties.LookAndFeel.SkinName = "Foggy"
		Me.TextEdit5.Properties.LookAndFeel.UseDefaultLookAndFeel = False
		Me.TextEdit5.Properties.UseSystemPasswordChar = True
		Me.TextEdit5.Size = New System.Drawing.Size(195, 20)
		Me.TextEdit5.TabIndex = 13
		'
		'TextEdit6
		'
		Me.TextEdit6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TextEdit6.Location = New System.Drawing.Point(383, 214)
		Me.TextEdit6.Margin = New System.Windows.Forms.Padding(10)
		Me.TextEdit6.Name = "TextEdit6"
		Me.TextEdit6.Properties.Appearance.Font = New System.Drawing.Font("Arial", 10.0!)
		Me.TextEdit6.Properties.Appearance.Options.UseFont = True
		Me.TextEdit6.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
		Me.TextEdit6.Properties.LookAndFeel.SkinName = "Foggy"
		Me.TextEdit6.Properties.LookAndFeel.UseDefaultLookAndFeel = False
		Me.TextEdit6.Size = New System.Drawing.Size(195, 20)
		Me.TextEdit6.TabIndex = 11
		'
		'PictureBox2
		'
		Me.PictureBox2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PictureBox2.Image = My.Resources.bg_splash
		Me.PictureBox2.Location = New System.Drawing.Point(0, 0)
		Me.PictureBox2.Margin = New System.Windows.Forms.Padding(0)
		Me.PictureBox2.Name = "PictureBox2"
		Me.PictureBox2.Size = New System.Drawing.Size(623, 392)
		Me.PictureBox2.TabIndex = 16
		Me.PictureBox2.TabStop = False
		'
		'TileNavPane1
		'
		Me.TileNavPane1.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(73, Byte), Integer), CType(CType(88, Byte), Integer))
		Me.TileNavPane1.Appearance.Options.UseBackColor = True
		Me.TileNavPane1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.TileNavPane1.ButtonPadding = New System.Windows.Forms.Padding(12)
		Me.TileNavPane1.Buttons.Add(Me.NavButton2)
		Me.TileNavPane1.Buttons.Add(Me.NavButton3)
		Me.TileNavPane1.Buttons.Add(Me.NavButton4)
		Me.TileNavPane1.Buttons.Add(Me.NavButton6)
		Me.TileNavPane1.Buttons.Add(Me.NavButton5)
		Me.TileNavPane1.DefaultCategory.Name = "TileNavCategory1"
		Me.TileNavPane1.DefaultCategory.OptionsDropDown.BackColor = System.Drawing.Color.Empty
		Me.TileNavPane1.DefaultCategory.OwnerCollection = Nothing
		Me.TileNavPane1.DefaultCategory.Tile.DropDownOptions.BeakColor = System.Drawing.Color.Empty
		Me.TileNavPane1.DefaultCategory.Tile.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.Default
		Me.TileNavPane1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TileNavPane1.Location = New System.Drawing.Point(0, 414)
		Me.TileNavPane1.Margin = New System.Windows.Forms.Padding(0)
		Me.TileNavPane1.Name = "TileNavPane1"
		Me.TileNavPane1.OptionsPrimaryDropDown.BackColor = System.Drawing.Color.Empty
		Me.TileNavPane1.OptionsSecondaryDropDown.BackColor = System.Drawing.Color.Empty
		Me.TileNavPane1.Size = New System.Drawing.Size(623, 24)
		Me.TileNavPane1.TabIndex = 4
		Me.TileNavPane1.Text = "TileNavPane1"
		'
		'NavButton2
		'
		Me.NavButton2.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Left
		Me.NavButton2.Appearance.Font = New System.Drawing.Font("Calibri", 10.0!)
		Me.NavButton2.Appearance.Options.UseFont = True
		Me.NavButton2.Caption = "Pronto"
		Me.NavButton2.Enabled = False
		Me.NavButton2.Name = "NavButton2"
		'
		'NavButton3
		'
		Me.NavButton3.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
		Me.NavButton3.Appearance.Font = New System.Drawing.Font("Calibri", 10.0!)
		Me.NavButton3.Appearance.Options.UseFont = True
		Me.NavButton3.AppearanceHovered.Font = New System.Drawing.Font("Calibri", 10.0!)
		Me.NavButton3.AppearanceHovered.Options.UseFont = True
		Me.NavButton3.AppearanceSelected.Font = New System.Drawing.Font("Calibri", 10.0!)
		Me.NavButton3.AppearanceSelected.Options.UseFont = True
		Me.NavButton3.Caption = "Created with Zenrerex"
		Me.NavButton3.Name = "NavButton3"
		'
		'NavButton4
		'
		Me.NavButton4.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
		Me.NavButton4.Appearance.Font = New System.Drawing.Font("Calibri", 10.0!)
		Me.NavButton4.Appearance.Options.UseFont = True
		Me.NavButton4.AppearanceHovered.Font = New System.Drawing.Font("Arial", 8.0!)
		Me.NavButton4.AppearanceHovered.Options.UseFont = True
		Me.NavButton4.AppearanceSelected.Font = New System.Drawing.Font("Arial", 8.0!)
		Me.NavButton4.AppearanceSelected.Options.UseFont = True
		Me.NavButton4.Caption = "Licenza Software"
		Me.NavButton4.Name = "NavButton4"
		'
		'NavButton6
		'
		Me.NavButton6.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
		Me.NavButton6.Appearance.BackColor = System.Drawing.Color.Blue
		Me.NavButton6.Appearance.Options.UseBackColor = True
		Me.NavButton6.Caption = "AI"
		Me.NavButton6.Name = "NavButton6"
		Me.NavButton6.Visible = False
		'
		'NavButton5
		'
		Me.NavButton5.Alignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
		Me.NavButton5.Appearance.BackColor = System.Drawing.Color.Red
		Me.NavButton5.Appearance.Options.UseBackColor = True
		Me.NavButton5.Caption = "LUA"
		Me.NavButton5.Name = "NavButton5"
		Me.NavButton5.Visible = False
		'
		'TableLayoutPanel1
		'
		Me.TableLayoutPanel1.ColumnCount = 1
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel1.Controls.Add(Me.TileNavPane1, 0, 1)
		Me.TableLayoutPanel1.Controls.Add(Me.XtraTabControl1, 0, 0)
		Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
		Me.TableLayoutPanel1.RowCount = 2
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
		Me.TableLayoutPanel1.Size = New System.Drawing.Size(623, 438)
		Me.TableLayoutPanel1.TabIndex = 5
		'
		'SplashScreenManager1
		'
		Me.SplashScreenManager1.ClosingDelay = 500
		'
		'SplashScreenManager2
		'
		Me.SplashScreenManager2.ClosingDelay = 500
		'
		'FSplash
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.ClientSize = New System.Drawing.Size(623, 438)
		Me.Controls.Add(Me.TableLayoutPanel1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.LookAndFeel.SkinName = "Foggy"
		Me.LookAndFeel.UseDefaultLookAndFeel = False
		Me.Name = "FSplash"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Zenrerex"
		CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.XtraTabControl1.ResumeLayout(False)
		Me.XtraTabPage1.ResumeLayout(False)
		Me.XtraTabPage1.PerformLayout()
		CType(Me.TextEdit4.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LookUpEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.TextEdit3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.TextEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.XtraTabPage2.ResumeLayout(False)
		CType(Me.TextEdit5.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.TextEdit6.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TableLayoutPanel1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
	Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
	Friend WithEvents XtraTabPage2 As DevExpress.XtraTab.XtraTabPage
	Friend WithEvents TextEdit3 As DevExpress.XtraEditors.TextEdit
	Friend WithEvents TextEdit1 As DevExpress.XtraEditors.ComboBoxEdit
	Friend WithEvents TextEdit2 As DevExpress.XtraEditors.ComboBoxEdit
	Friend WithEvents TileNavPane1 As DevExpress.XtraBars.Navigation.TileNavPane
	Friend WithEvents NavButton2 As DevExpress.XtraBars.Navigation.NavButton
	Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
	Friend WithEvents SimpleButton4 As DevExpress.XtraEditors.SimpleButton
	Friend WithEvents TextEdit5 As DevExpress.XtraEditors.TextEdit
	Friend WithEvents TextEdit6 As DevExpress.XtraEditors.TextEdit
	Friend WithEvents SimpleButton2 As DevExpress.XtraEditors.SimpleButton
	Friend WithEvents SimpleButton3 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager
    Friend WithEvents SplashScreenManager2 As DevExpress.XtraSplashScreen.SplashScreenManager
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents NavButton4 As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents NavButton5 As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents LookUpEdit1 As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents Label9 As Label
    Friend WithEvents NavButton3 As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents Label10 As Label
    Friend WithEvents TextEdit4 As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents NavButton6 As DevExpress.XtraBars.Navigation.NavButton
End Class
