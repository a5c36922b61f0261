<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class COpzioni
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(COpzioni))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SimpleButton3 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton4 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ContenitoreTAB = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage()
        Me.CEditorCategorieUtenti1 = New Zenrerex.CEditorCategorieUtenti()
        Me.XtraTabPage9 = New DevExpress.XtraTab.XtraTabPage()
        Me.CEditorDataBase1 = New Zenrerex.CEditorDataBase()
        Me.XtraTabPage20 = New DevExpress.XtraTab.XtraTabPage()
        Me.CEditorSettaggi1 = New Zenrerex.CEditorSettaggi()
        Me.XtraTabPage18 = New DevExpress.XtraTab.XtraTabPage()
        Me.CEditorSettaggi2 = New Zenrerex.CEditorSettaggiLANVEBEX()
        Me.XtraTabPage15 = New DevExpress.XtraTab.XtraTabPage()
        Me.XtraTabPage21 = New DevExpress.XtraTab.XtraTabPage()
        Me.CImportatoreDati1 = New Zenrerex.CImportatoreDati()
        Me.XtraTabPage2 = New DevExpress.XtraTab.XtraTabPage()
        Me.CEditorUtenti1 = New Zenrerex.CEditorUtenti()
        Me.XtraTabPage4 = New DevExpress.XtraTab.XtraTabPage()
        Me.CEditorTabelle1 = New Zenrerex.CEditorTabelle()
        Me.XtraTabPage5 = New DevExpress.XtraTab.XtraTabPage()
        Me.CEditorCampi1 = New Zenrerex.CEditorCampi()
        Me.XtraTabPage3 = New DevExpress.XtraTab.XtraTabPage()
        Me.CEditorModuli1 = New Zenrerex.CEditorSezioni()
        Me.XtraTabPage6 = New DevExpress.XtraTab.XtraTabPage()
        Me.CEditorElenchi1 = New Zenrerex.CEditorElenchi()
        Me.XtraTabPage8 = New DevExpress.XtraTab.XtraTabPage()
        Me.CEditorDatiTabelle1 = New Zenrerex.CEditorDatiTabelle()
        Me.XtraTabPage10 = New DevExpress.XtraTab.XtraTabPage()
        Me.CEditorAlberi1 = New Zenrerex.CEditorAlberi()
        Me.XtraTabPage11 = New DevExpress.XtraTab.XtraTabPage()
        Me.CEditorContatori1 = New Zenrerex.CEditorContatori()
        Me.XtraTabPage12 = New DevExpress.XtraTab.XtraTabPage()
        Me.CEditorCostanti1 = New Zenrerex.CEditorCostanti()
        Me.XtraTabPage13 = New DevExpress.XtraTab.XtraTabPage()
        Me.CEditorArchivi1 = New Zenrerex.CEditorArchivi()
        Me.XtraTabPage14 = New DevExpress.XtraTab.XtraTabPage()
        Me.CElencoStampe1 = New Zenrerex.CElencoStampe()
        Me.XtraTabPage16 = New DevExpress.XtraTab.XtraTabPage()
        Me.CElencoScript1 = New Zenrerex.CEditorScript()
        Me.XtraTabPage7 = New DevExpress.XtraTab.XtraTabPage()
        Me.CEditorRipartitori1 = New Zenrerex.CEditorRipartitori()
        Me.XtraTabPage17 = New DevExpress.XtraTab.XtraTabPage()
        Me.CEditorReport1 = New Zenrerex.CEditorReport()
        Me.XtraTabPage19 = New DevExpress.XtraTab.XtraTabPage()
        Me.CEditorMail1 = New Zenrerex.CEditorMail()
        Me.XtraTabPage22 = New DevExpress.XtraTab.XtraTabPage()
        Me.CEditorScriptLUA1 = New Zenrerex.CEditorScriptLUA()
        Me.XtraTabPage23 = New DevExpress.XtraTab.XtraTabPage()
        Me.CLogCloud1 = New Zenrerex.CLogCloud()
        Me.XtraTabPage24 = New DevExpress.XtraTab.XtraTabPage()
        Me.Csql1 = New Zenrerex.CSQL()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.ContenitoreTAB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContenitoreTAB.SuspendLayout()
        Me.XtraTabPage1.SuspendLayout()
        Me.XtraTabPage9.SuspendLayout()
        Me.XtraTabPage20.SuspendLayout()
        Me.XtraTabPage18.SuspendLayout()
        Me.XtraTabPage21.SuspendLayout()
        Me.XtraTabPage2.SuspendLayout()
        Me.XtraTabPage4.SuspendLayout()
        Me.XtraTabPage5.SuspendLayout()
        Me.XtraTabPage3.SuspendLayout()
        Me.XtraTabPage6.SuspendLayout()
        Me.XtraTabPage8.SuspendLayout()
        Me.XtraTabPage10.SuspendLayout()
        Me.XtraTabPage11.SuspendLayout()
        Me.XtraTabPage12.SuspendLayout()
        Me.XtraTabPage13.SuspendLayout()
        Me.XtraTabPage14.SuspendLayout()
        Me.XtraTabPage16.SuspendLayout()
        Me.XtraTabPage7.SuspendLayout()
        Me.XtraTabPage17.SuspendLayout()
        Me.XtraTabPage19.SuspendLayout()
        Me.XtraTabPage22.SuspendLayout()
        Me.XtraTabPage23.SuspendLayout()
        Me.XtraTabPage24.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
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
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(834, 500)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.Panel1.Controls.Add(Me.SimpleButton3)
        Me.Panel1.Controls.Add(Me.SimpleButton4)
        Me.Panel1.Controls.Add(Me.SimpleButton1)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(834, 60)
        Me.Panel1.TabIndex = 0
        '
        'SimpleButton3
        '
        Me.SimpleButton3.AllowFocus = False
        Me.SimpleButton3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SimpleButton3.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.SimpleButton3.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.SimpleButton3.Appearance.ForeColor = System.Drawing.Color.White
        Me.SimpleButton3.Appearance.Options.UseBackColor = True
        Me.SimpleButton3.Appearance.Options.UseFont = True
        Me.SimpleButton3.Appearance.Options.UseForeColor = True
        Me.SimpleButton3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleButton3.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleRight
        Me.SimpleButton3.Location = New System.Drawing.Point(546, 17)
        Me.SimpleButton3.LookAndFeel.SkinName = "Foggy"
        Me.SimpleButton3.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.SimpleButton3.LookAndFeel.UseDefaultLookAndFeel = False
        Me.SimpleButton3.Margin = New System.Windows.Forms.Padding(5, 21, 5, 7)
        Me.SimpleButton3.Name = "SimpleButton3"
        Me.SimpleButton3.Size = New System.Drawing.Size(85, 32)
        Me.SimpleButton3.TabIndex = 9
        Me.SimpleButton3.Text = "Guida"
        '
        'SimpleButton4
        '
        Me.SimpleButton4.AllowFocus = False
        Me.SimpleButton4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SimpleButton4.Appearance.BackColor = System.Drawing.Color.SteelBlue
        Me.SimpleButton4.Appearance.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.SimpleButton4.Appearance.ForeColor = System.Drawing.Color.White
        Me.SimpleButton4.Appearance.Options.UseBackColor = True
        Me.SimpleButton4.Appearance.Options.UseFont = True
        Me.SimpleButton4.Appearance.Options.UseForeColor = True
        Me.SimpleButton4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleButton4.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleRight
        Me.SimpleButton4.Location = New System.Drawing.Point(639, 18)
        Me.SimpleButton4.LookAndFeel.SkinName = "Foggy"
        Me.SimpleButton4.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.SimpleButton4.LookAndFeel.UseDefaultLookAndFeel = False
        Me.SimpleButton4.Name = "SimpleButton4"
        Me.SimpleButton4.Size = New System.Drawing.Size(85, 32)
        Me.SimpleButton4.TabIndex = 5
        Me.SimpleButton4.Text = "Salva"
        '
        'SimpleButton1
        '
        Me.SimpleButton1.AllowFocus = False
        Me.SimpleButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SimpleButton1.Appearance.BackColor = System.Drawing.Color.MediumSeaGreen
        Me.SimpleButton1.Appearance.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.SimpleButton1.Appearance.ForeColor = System.Drawing.Color.White
        Me.SimpleButton1.Appearance.Options.UseBackColor = True
        Me.SimpleButton1.Appearance.Options.UseFont = True
        Me.SimpleButton1.Appearance.Options.UseForeColor = True
        Me.SimpleButton1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleButton1.Image = CType(resources.GetObject("SimpleButton1.Image"), System.Drawing.Image)
        Me.SimpleButton1.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleRight
        Me.SimpleButton1.Location = New System.Drawing.Point(730, 18)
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
        Me.Label1.Font = New System.Drawing.Font("Arial", 22.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(13, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(117, 35)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Opzioni"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ContenitoreTAB
        '
        Me.ContenitoreTAB.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.ContenitoreTAB.Appearance.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.ContenitoreTAB.Appearance.Options.UseBackColor = True
        Me.ContenitoreTAB.Appearance.Options.UseFont = True
        Me.ContenitoreTAB.AppearancePage.Header.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.ContenitoreTAB.AppearancePage.Header.Options.UseFont = True
        Me.ContenitoreTAB.AppearancePage.PageClient.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.ContenitoreTAB.AppearancePage.PageClient.Options.UseBackColor = True
        Me.ContenitoreTAB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContenitoreTAB.Location = New System.Drawing.Point(15, 70)
        Me.ContenitoreTAB.LookAndFeel.SkinName = "Metropolis"
        Me.ContenitoreTAB.LookAndFeel.UseDefaultLookAndFeel = False
        Me.ContenitoreTAB.Margin = New System.Windows.Forms.Padding(15, 10, 15, 15)
        Me.ContenitoreTAB.Name = "ContenitoreTAB"
        Me.ContenitoreTAB.SelectedTabPage = Me.XtraTabPage1
        Me.ContenitoreTAB.Size = New System.Drawing.Size(804, 415)
        Me.ContenitoreTAB.TabIndex = 1
        Me.ContenitoreTAB.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage9, Me.XtraTabPage20, Me.XtraTabPage18, Me.XtraTabPage15, Me.XtraTabPage21, Me.XtraTabPage1, Me.XtraTabPage2, Me.XtraTabPage4, Me.XtraTabPage5, Me.XtraTabPage3, Me.XtraTabPage6, Me.XtraTabPage8, Me.XtraTabPage10, Me.XtraTabPage11, Me.XtraTabPage12, Me.XtraTabPage13, Me.XtraTabPage14, Me.XtraTabPage16, Me.XtraTabPage7, Me.XtraTabPage17, Me.XtraTabPage19, Me.XtraTabPage22, Me.XtraTabPage23, Me.XtraTabPage24})
        '
        'XtraTabPage1
        '
        Me.XtraTabPage1.Controls.Add(Me.CEditorCategorieUtenti1)
        Me.XtraTabPage1.Name = "XtraTabPage1"
        Me.XtraTabPage1.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage1.Text = "Categorie Utenti"
        '
        'CEditorCategorieUtenti1
        '
        Me.CEditorCategorieUtenti1.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.CEditorCategorieUtenti1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CEditorCategorieUtenti1.Location = New System.Drawing.Point(0, 0)
        Me.CEditorCategorieUtenti1.Margin = New System.Windows.Forms.Padding(0)
        Me.CEditorCategorieUtenti1.Name = "CEditorCategorieUtenti1"
        Me.CEditorCategorieUtenti1.Padding = New System.Windows.Forms.Padding(15)
        Me.CEditorCategorieUtenti1.Size = New System.Drawing.Size(802, 387)
        Me.CEditorCategorieUtenti1.TabIndex = 0
        '
        'XtraTabPage9
        '
        Me.XtraTabPage9.Controls.Add(Me.CEditorDataBase1)
        Me.XtraTabPage9.Name = "XtraTabPage9"
        Me.XtraTabPage9.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage9.Text = "Account"
        '
        'CEditorDataBase1
        '
        Me.CEditorDataBase1.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.CEditorDataBase1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CEditorDataBase1.Location = New System.Drawing.Point(0, 0)
        Me.CEditorDataBase1.Margin = New System.Windows.Forms.Padding(0)
        Me.CEditorDataBase1.Name = "CEditorDataBase1"
        Me.CEditorDataBase1.Size = New System.Drawing.Size(802, 387)
        Me.CEditorDataBase1.TabIndex = 0
        '
        'XtraTabPage20
        '
        Me.XtraTabPage20.Controls.Add(Me.CEditorSettaggi1)
        Me.XtraTabPage20.Name = "XtraTabPage20"
        Me.XtraTabPage20.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage20.Text = "Settaggi"
        '
        'CEditorSettaggi1
        '
        Me.CEditorSettaggi1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CEditorSettaggi1.Location = New System.Drawing.Point(0, 0)
        Me.CEditorSettaggi1.Margin = New System.Windows.Forms.Padding(0)
        Me.CEditorSettaggi1.Name = "CEditorSettaggi1"
        Me.CEditorSettaggi1.Size = New System.Drawing.Size(802, 387)
        Me.CEditorSettaggi1.TabIndex = 0
        '
        'XtraTabPage18
        '
        Me.XtraTabPage18.Controls.Add(Me.CEditorSettaggi2)
        Me.XtraTabPage18.Name = "XtraTabPage18"
        Me.XtraTabPage18.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage18.Text = "Settaggi D-One"
        '
        'CEditorSettaggi2
        '
        Me.CEditorSettaggi2.BackColor = System.Drawing.Color.White
        Me.CEditorSettaggi2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CEditorSettaggi2.Location = New System.Drawing.Point(0, 0)
        Me.CEditorSettaggi2.Margin = New System.Windows.Forms.Padding(0)
        Me.CEditorSettaggi2.Name = "CEditorSettaggi2"
        Me.CEditorSettaggi2.Size = New System.Drawing.Size(802, 387)
        Me.CEditorSettaggi2.TabIndex = 0
        '
        'XtraTabPage15
        '
        Me.XtraTabPage15.Name = "XtraTabPage15"
        Me.XtraTabPage15.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage15.Text = "I tuoi Dati"
        '
        'XtraTabPage21
        '
        Me.XtraTabPage21.Controls.Add(Me.CImportatoreDati1)
        Me.XtraTabPage21.Name = "XtraTabPage21"
        Me.XtraTabPage21.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage21.Text = "Importatore Dati"
        '
        'CImportatoreDati1
        '
        Me.CImportatoreDati1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CImportatoreDati1.Location = New System.Drawing.Point(0, 0)
        Me.CImportatoreDati1.Margin = New System.Windows.Forms.Padding(0)
        Me.CImportatoreDati1.Name = "CImportatoreDati1"
        Me.CImportatoreDati1.Size = New System.Drawing.Size(802, 387)
        Me.CImportatoreDati1.TabIndex = 0
        '
        'XtraTabPage2
        '
        Me.XtraTabPage2.Controls.Add(Me.CEditorUtenti1)
        Me.XtraTabPage2.Name = "XtraTabPage2"
        Me.XtraTabPage2.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage2.Text = "Utenti"
        '
        'CEditorUtenti1
        '
        Me.CEditorUtenti1.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.CEditorUtenti1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CEditorUtenti1.Location = New System.Drawing.Point(0, 0)
        Me.CEditorUtenti1.Margin = New System.Windows.Forms.Padding(0)
        Me.CEditorUtenti1.Name = "CEditorUtenti1"
        Me.CEditorUtenti1.Size = New System.Drawing.Size(802, 387)
        Me.CEditorUtenti1.TabIndex = 0
        '
        'XtraTabPage4
        '
        Me.XtraTabPage4.Controls.Add(Me.CEditorTabelle1)
        Me.XtraTabPage4.Name = "XtraTabPage4"
        Me.XtraTabPage4.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage4.Text = "Tabelle"
        '
        'CEditorTabelle1
        '
        Me.CEditorTabelle1.BackColor = System.Drawing.Color.White
        Me.CEditorTabelle1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CEditorTabelle1.Location = New System.Drawing.Point(0, 0)
        Me.CEditorTabelle1.Margin = New System.Windows.Forms.Padding(0)
        Me.CEditorTabelle1.Name = "CEditorTabelle1"
        Me.CEditorTabelle1.PaginaTAB = Nothing
        Me.CEditorTabelle1.Size = New System.Drawing.Size(802, 387)
        Me.CEditorTabelle1.TabIndex = 0
        '
        'XtraTabPage5
        '
        Me.XtraTabPage5.Controls.Add(Me.CEditorCampi1)
        Me.XtraTabPage5.Name = "XtraTabPage5"
        Me.XtraTabPage5.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage5.Text = "Campi"
        '
        'CEditorCampi1
        '
        Me.CEditorCampi1.BackColor = System.Drawing.Color.White
        Me.CEditorCampi1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CEditorCampi1.Location = New System.Drawing.Point(0, 0)
        Me.CEditorCampi1.Margin = New System.Windows.Forms.Padding(0)
        Me.CEditorCampi1.Name = "CEditorCampi1"
        Me.CEditorCampi1.Padding = New System.Windows.Forms.Padding(10)
        Me.CEditorCampi1.Size = New System.Drawing.Size(802, 387)
        Me.CEditorCampi1.TabIndex = 0
        '
        'XtraTabPage3
        '
        Me.XtraTabPage3.Appearance.PageClient.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.XtraTabPage3.Appearance.PageClient.Options.UseBackColor = True
        Me.XtraTabPage3.Controls.Add(Me.CEditorModuli1)
        Me.XtraTabPage3.Name = "XtraTabPage3"
        Me.XtraTabPage3.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage3.Text = "Sezioni"
        '
        'CEditorModuli1
        '
        Me.CEditorModuli1.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.CEditorModuli1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CEditorModuli1.Location = New System.Drawing.Point(0, 0)
        Me.CEditorModuli1.Margin = New System.Windows.Forms.Padding(0)
        Me.CEditorModuli1.Name = "CEditorModuli1"
        Me.CEditorModuli1.Padding = New System.Windows.Forms.Padding(10)
        Me.CEditorModuli1.PaginaTAB = Nothing
        Me.CEditorModuli1.Size = New System.Drawing.Size(802, 387)
        Me.CEditorModuli1.TabIndex = 0
        '
        'XtraTabPage6
        '
        Me.XtraTabPage6.Controls.Add(Me.CEditorElenchi1)
        Me.XtraTabPage6.Name = "XtraTabPage6"
        Me.XtraTabPage6.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage6.Text = "Liste"
        '
        'CEditorElenchi1
        '
        Me.CEditorElenchi1.BackColor = System.Drawing.Color.White
        Me.CEditorElenchi1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CEditorElenchi1.Location = New System.Drawing.Point(0, 0)
        Me.CEditorElenchi1.Margin = New System.Windows.Forms.Padding(0)
        Me.CEditorElenchi1.Name = "CEditorElenchi1"
        Me.CEditorElenchi1.Size = New System.Drawing.Size(802, 387)
        Me.CEditorElenchi1.TabIndex = 0
        '
        'XtraTabPage8
        '
        Me.XtraTabPage8.Controls.Add(Me.CEditorDatiTabelle1)
        Me.XtraTabPage8.Name = "XtraTabPage8"
        Me.XtraTabPage8.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage8.Text = "Editor Tabelle"
        '
        'CEditorDatiTabelle1
        '
        Me.CEditorDatiTabelle1.BackColor = System.Drawing.Color.White
        Me.CEditorDatiTabelle1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CEditorDatiTabelle1.Location = New System.Drawing.Point(0, 0)
        Me.CEditorDatiTabelle1.Margin = New System.Windows.Forms.Padding(0)
        Me.CEditorDatiTabelle1.Name = "CEditorDatiTabelle1"
        Me.CEditorDatiTabelle1.Size = New System.Drawing.Size(802, 387)
        Me.CEditorDatiTabelle1.TabIndex = 0
        '
        'XtraTabPage10
        '
        Me.XtraTabPage10.Controls.Add(Me.CEditorAlberi1)
        Me.XtraTabPage10.Name = "XtraTabPage10"
        Me.XtraTabPage10.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage10.Text = "Alberi"
        '
        'CEditorAlberi1
        '
        Me.CEditorAlberi1.BackColor = System.Drawing.Color.White
        Me.CEditorAlberi1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CEditorAlberi1.Location = New System.Drawing.Point(0, 0)
        Me.CEditorAlberi1.Margin = New System.Windows.Forms.Padding(0)
        Me.CEditorAlberi1.Name = "CEditorAlberi1"
        Me.CEditorAlberi1.Size = New System.Drawing.Size(802, 387)
        Me.CEditorAlberi1.TabIndex = 0
        '
        'XtraTabPage11
        '
        Me.XtraTabPage11.Controls.Add(Me.CEditorContatori1)
        Me.XtraTabPage11.Name = "XtraTabPage11"
        Me.XtraTabPage11.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage11.Text = "Contatori"
        '
        'CEditorContatori1
        '
        Me.CEditorContatori1.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.CEditorContatori1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CEditorContatori1.Location = New System.Drawing.Point(0, 0)
        Me.CEditorContatori1.Margin = New System.Windows.Forms.Padding(0)
        Me.CEditorContatori1.Name = "CEditorContatori1"
        Me.CEditorContatori1.Padding = New System.Windows.Forms.Padding(10)
        Me.CEditorContatori1.Size = New System.Drawing.Size(802, 387)
        Me.CEditorContatori1.TabIndex = 0
        '
        'XtraTabPage12
        '
        Me.XtraTabPage12.Controls.Add(Me.CEditorCostanti1)
        Me.XtraTabPage12.Name = "XtraTabPage12"
        Me.XtraTabPage12.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage12.Text = "Costanti"
        '
        'CEditorCostanti1
        '
        Me.CEditorCostanti1.BackColor = System.Drawing.Color.Red
        Me.CEditorCostanti1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CEditorCostanti1.Location = New System.Drawing.Point(0, 0)
        Me.CEditorCostanti1.Margin = New System.Windows.Forms.Padding(0)
        Me.CEditorCostanti1.Name = "CEditorCostanti1"
        Me.CEditorCostanti1.Padding = New System.Windows.Forms.Padding(10)
        Me.CEditorCostanti1.Size = New System.Drawing.Size(802, 387)
        Me.CEditorCostanti1.TabIndex = 0
        '
        'XtraTabPage13
        '
        Me.XtraTabPage13.Controls.Add(Me.CEditorArchivi1)
        Me.XtraTabPage13.Name = "XtraTabPage13"
        Me.XtraTabPage13.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage13.Text = "Archivi"
        '
        'CEditorArchivi1
        '
        Me.CEditorArchivi1.BackColor = System.Drawing.Color.White
        Me.CEditorArchivi1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CEditorArchivi1.Location = New System.Drawing.Point(0, 0)
        Me.CEditorArchivi1.Margin = New System.Windows.Forms.Padding(0)
        Me.CEditorArchivi1.Name = "CEditorArchivi1"
        Me.CEditorArchivi1.Size = New System.Drawing.Size(802, 387)
        Me.CEditorArchivi1.TabIndex = 0
        '
        'XtraTabPage14
        '
        Me.XtraTabPage14.Controls.Add(Me.CElencoStampe1)
        Me.XtraTabPage14.Name = "XtraTabPage14"
        Me.XtraTabPage14.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage14.Text = "Stampe"
        '
        'CElencoStampe1
        '
        Me.CElencoStampe1.BackColor = System.Drawing.Color.White
        Me.CElencoStampe1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CElencoStampe1.Location = New System.Drawing.Point(0, 0)
        Me.CElencoStampe1.Margin = New System.Windows.Forms.Padding(0)
        Me.CElencoStampe1.Name = "CElencoStampe1"
        Me.CElencoStampe1.Size = New System.Drawing.Size(802, 387)
        Me.CElencoStampe1.TabIndex = 0
        '
        'XtraTabPage16
        '
        Me.XtraTabPage16.Controls.Add(Me.CElencoScript1)
        Me.XtraTabPage16.Name = "XtraTabPage16"
        Me.XtraTabPage16.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage16.Text = "Script VB"
        '
        'CElencoScript1
        '
        Me.CElencoScript1.BackColor = System.Drawing.Color.White
        Me.CElencoScript1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CElencoScript1.Location = New System.Drawing.Point(0, 0)
        Me.CElencoScript1.Margin = New System.Windows.Forms.Padding(0)
        Me.CElencoScript1.Name = "CElencoScript1"
        Me.CElencoScript1.Size = New System.Drawing.Size(802, 387)
        Me.CElencoScript1.TabIndex = 0
        '
        'XtraTabPage7
        '
        Me.XtraTabPage7.Controls.Add(Me.CEditorRipartitori1)
        Me.XtraTabPage7.Name = "XtraTabPage7"
        Me.XtraTabPage7.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage7.Text = "Ripartitori di Valore"
        '
        'CEditorRipartitori1
        '
        Me.CEditorRipartitori1.BackColor = System.Drawing.Color.Yellow
        Me.CEditorRipartitori1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CEditorRipartitori1.Location = New System.Drawing.Point(0, 0)
        Me.CEditorRipartitori1.Margin = New System.Windows.Forms.Padding(0)
        Me.CEditorRipartitori1.Name = "CEditorRipartitori1"
        Me.CEditorRipartitori1.Size = New System.Drawing.Size(802, 387)
        Me.CEditorRipartitori1.TabIndex = 0
        '
        'XtraTabPage17
        '
        Me.XtraTabPage17.Controls.Add(Me.CEditorReport1)
        Me.XtraTabPage17.Name = "XtraTabPage17"
        Me.XtraTabPage17.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage17.Text = "Report"
        '
        'CEditorReport1
        '
        Me.CEditorReport1.BackColor = System.Drawing.Color.Yellow
        Me.CEditorReport1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CEditorReport1.Location = New System.Drawing.Point(0, 0)
        Me.CEditorReport1.Margin = New System.Windows.Forms.Padding(0)
        Me.CEditorReport1.Name = "CEditorReport1"
        Me.CEditorReport1.Size = New System.Drawing.Size(802, 387)
        Me.CEditorReport1.TabIndex = 0
        '
        'XtraTabPage19
        '
        Me.XtraTabPage19.Controls.Add(Me.CEditorMail1)
        Me.XtraTabPage19.Name = "XtraTabPage19"
        Me.XtraTabPage19.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage19.Text = "Template Mail"
        '
        'CEditorMail1
        '
        Me.CEditorMail1.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.CEditorMail1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CEditorMail1.Location = New System.Drawing.Point(0, 0)
        Me.CEditorMail1.Margin = New System.Windows.Forms.Padding(0)
        Me.CEditorMail1.Name = "CEditorMail1"
        Me.CEditorMail1.Size = New System.Drawing.Size(802, 387)
        Me.CEditorMail1.TabIndex = 0
        '
        'XtraTabPage22
        '
        Me.XtraTabPage22.Controls.Add(Me.CEditorScriptLUA1)
        Me.XtraTabPage22.Name = "XtraTabPage22"
        Me.XtraTabPage22.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage22.Text = "Script"
        '
        'CEditorScriptLUA1
        '
        Me.CEditorScriptLUA1.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.CEditorScriptLUA1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CEditorScriptLUA1.Location = New System.Drawing.Point(0, 0)
        Me.CEditorScriptLUA1.Margin = New System.Windows.Forms.Padding(0)
        Me.CEditorScriptLUA1.Name = "CEditorScriptLUA1"
        Me.CEditorScriptLUA1.Size = New System.Drawing.Size(802, 387)
        Me.CEditorScriptLUA1.TabIndex = 0
        '
        'XtraTabPage23
        '
        Me.XtraTabPage23.Controls.Add(Me.CLogCloud1)
        Me.XtraTabPage23.Name = "XtraTabPage23"
        Me.XtraTabPage23.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage23.Text = "Log Cloud"
        '
        'CLogCloud1
        '
        Me.CLogCloud1.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.CLogCloud1.Dettaglio = Nothing
        Me.CLogCloud1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CLogCloud1.Location = New System.Drawing.Point(0, 0)
        Me.CLogCloud1.Margin = New System.Windows.Forms.Padding(0)
        Me.CLogCloud1.Name = "CLogCloud1"
        Me.CLogCloud1.Size = New System.Drawing.Size(802, 387)
        Me.CLogCloud1.TabIndex = 0
        '
        'XtraTabPage24
        '
        Me.XtraTabPage24.Controls.Add(Me.Csql1)
        Me.XtraTabPage24.Name = "XtraTabPage24"
        Me.XtraTabPage24.Size = New System.Drawing.Size(802, 387)
        Me.XtraTabPage24.Text = "SQL"
        '
        'Csql1
        '
        Me.Csql1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Csql1.Location = New System.Drawing.Point(0, 0)
        Me.Csql1.Margin = New System.Windows.Forms.Padding(0)
        Me.Csql1.Name = "Csql1"
        Me.Csql1.Size = New System.Drawing.Size(802, 387)
        Me.Csql1.TabIndex = 0
        '
        'COpzioni
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "COpzioni"
        Me.Size = New System.Drawing.Size(834, 500)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ContenitoreTAB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContenitoreTAB.ResumeLayout(False)
        Me.XtraTabPage1.ResumeLayout(False)
        Me.XtraTabPage9.ResumeLayout(False)
        Me.XtraTabPage20.ResumeLayout(False)
        Me.XtraTabPage18.ResumeLayout(False)
        Me.XtraTabPage21.ResumeLayout(False)
        Me.XtraTabPage2.ResumeLayout(False)
        Me.XtraTabPage4.ResumeLayout(False)
        Me.XtraTabPage5.ResumeLayout(False)
        Me.XtraTabPage3.ResumeLayout(False)
        Me.XtraTabPage6.ResumeLayout(False)
        Me.XtraTabPage8.ResumeLayout(False)
        Me.XtraTabPage10.ResumeLayout(False)
        Me.XtraTabPage11.ResumeLayout(False)
        Me.XtraTabPage12.ResumeLayout(False)
        Me.XtraTabPage13.ResumeLayout(False)
        Me.XtraTabPage14.ResumeLayout(False)
        Me.XtraTabPage16.ResumeLayout(False)
        Me.XtraTabPage7.ResumeLayout(False)
        Me.XtraTabPage17.ResumeLayout(False)
        Me.XtraTabPage19.ResumeLayout(False)
        Me.XtraTabPage22.ResumeLayout(False)
        Me.XtraTabPage23.ResumeLayout(False)
        Me.XtraTabPage24.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents SimpleButton4 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label1 As Label
    Friend WithEvents ContenitoreTAB As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage3 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage4 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage5 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage6 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CEditorElenchi1 As CEditorElenchi
    Friend WithEvents XtraTabPage8 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CEditorDatiTabelle1 As CEditorDatiTabelle
    Friend WithEvents XtraTabPage9 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage10 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage11 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CEditorAlberi1 As CEditorAlberi
    Friend WithEvents XtraTabPage12 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CEditorCostanti1 As CEditorCostanti
    Friend WithEvents CEditorDataBase1 As CEditorDataBase
    Friend WithEvents CEditorCategorieUtenti1 As CEditorCategorieUtenti
    Friend WithEvents CEditorUtenti1 As CEditorUtenti
    Friend WithEvents CEditorTabelle1 As CEditorTabelle
    Friend WithEvents CEditorCampi1 As CEditorCampi
    Friend WithEvents CEditorModuli1 As CEditorSezioni
    Friend WithEvents CEditorContatori1 As CEditorContatori
    Friend WithEvents XtraTabPage13 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CEditorArchivi1 As CEditorArchivi
    Friend WithEvents XtraTabPage14 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CElencoStampe1 As CElencoStampe
    Friend WithEvents XtraTabPage15 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage16 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CElencoScript1 As CEditorScript
    Friend WithEvents XtraTabPage7 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CEditorRipartitori1 As CEditorRipartitori
    Friend WithEvents XtraTabPage17 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CEditorReport1 As CEditorReport
    Friend WithEvents XtraTabPage18 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CEditorSettaggi2 As CEditorSettaggiLANVEBEX
    Friend WithEvents XtraTabPage19 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CEditorMail1 As CEditorMail
    Friend WithEvents XtraTabPage20 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CEditorSettaggi1 As CEditorSettaggi
    Friend WithEvents XtraTabPage21 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CImportatoreDati1 As CImportatoreDati
    Friend WithEvents SimpleButton3 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XtraTabPage22 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CEditorScriptLUA1 As CEditorScriptLUA
    Friend WithEvents XtraTabPage23 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CLogCloud1 As CLogCloud
    Friend WithEvents XtraTabPage24 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents Csql1 As CSQL
End Class
