<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CEditorAlberi
    Inherits System.Windows.Forms.UserControl

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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
    Me.components = New System.ComponentModel.Container()
    Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
    Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
    Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
    Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
    Dim SerializableAppearanceObject11 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
    Dim SerializableAppearanceObject12 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
    Dim SerializableAppearanceObject13 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
    Dim SerializableAppearanceObject14 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
    Dim SerializableAppearanceObject5 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
    Dim SerializableAppearanceObject6 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
    Dim SerializableAppearanceObject7 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
    Dim SerializableAppearanceObject8 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CEditorAlberi))
    Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
    Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
    Me.TextEdit1 = New DevExpress.XtraEditors.ComboBoxEdit()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.buttonImages = New System.Windows.Forms.ImageList(Me.components)
    Me.Immagini = New DevExpress.Utils.ImageCollection(Me.components)
    Me.CsAlbero1 = New Zenrerex.CSAlbero()
    Me.TableLayoutPanel2.SuspendLayout()
    Me.TableLayoutPanel1.SuspendLayout()
    CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.Immagini, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'TableLayoutPanel2
    '
    Me.TableLayoutPanel2.BackColor = System.Drawing.SystemColors.Control
    Me.TableLayoutPanel2.ColumnCount = 1
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel2.Controls.Add(Me.CsAlbero1, 0, 0)
    Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel1, 0, 1)
    Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
    Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
    Me.TableLayoutPanel2.RowCount = 2
    Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
    Me.TableLayoutPanel2.Size = New System.Drawing.Size(685, 448)
    Me.TableLayoutPanel2.TabIndex = 2
    '
    'TableLayoutPanel1
    '
    Me.TableLayoutPanel1.ColumnCount = 2
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 310.0!))
    Me.TableLayoutPanel1.Controls.Add(Me.TextEdit1, 1, 0)
    Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
    Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 408)
    Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
    Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
    Me.TableLayoutPanel1.RowCount = 1
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel1.Size = New System.Drawing.Size(685, 40)
    Me.TableLayoutPanel1.TabIndex = 1
    '
    'TextEdit1
    '
    Me.TextEdit1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TextEdit1.Location = New System.Drawing.Point(388, 0)
    Me.TextEdit1.Margin = New System.Windows.Forms.Padding(0, 0, 15, 0)
    Me.TextEdit1.Name = "TextEdit1"
    Me.TextEdit1.Properties.AllowMouseWheel = False
    Me.TextEdit1.Properties.Appearance.BackColor = System.Drawing.Color.White
    Me.TextEdit1.Properties.Appearance.BorderColor = System.Drawing.Color.Silver
    Me.TextEdit1.Properties.Appearance.Font = New System.Drawing.Font("Arial", 10.0!)
    Me.TextEdit1.Properties.Appearance.Options.UseBackColor = True
    Me.TextEdit1.Properties.Appearance.Options.UseBorderColor = True
    Me.TextEdit1.Properties.Appearance.Options.UseFont = True
    Me.TextEdit1.Properties.AppearanceDropDown.Font = New System.Drawing.Font("Arial", 11.0!)
    Me.TextEdit1.Properties.AppearanceDropDown.Options.UseFont = True
    Me.TextEdit1.Properties.AutoHeight = False
    Me.TextEdit1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
    Me.TextEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, True, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, "", 0, Nothing, True), New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Up, "", -1, True, True, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject11, SerializableAppearanceObject12, SerializableAppearanceObject13, SerializableAppearanceObject14, "", 1, Nothing, True), New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Down, "", -1, True, True, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject5, SerializableAppearanceObject6, SerializableAppearanceObject7, SerializableAppearanceObject8, "", 2, Nothing, True)})
    Me.TextEdit1.Properties.ImmediatePopup = True
    Me.TextEdit1.Properties.LookAndFeel.SkinName = "Foggy"
    Me.TextEdit1.Properties.LookAndFeel.UseDefaultLookAndFeel = False
    Me.TextEdit1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
    Me.TextEdit1.Size = New System.Drawing.Size(282, 22)
    Me.TextEdit1.TabIndex = 5
    '
    'Label1
    '
    Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Label1.AutoSize = True
    Me.Label1.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.Location = New System.Drawing.Point(323, 0)
    Me.Label1.Margin = New System.Windows.Forms.Padding(15, 0, 0, 0)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(52, 19)
    Me.Label1.TabIndex = 6
    Me.Label1.Text = "Label1"
    '
    'buttonImages
    '
    Me.buttonImages.ImageStream = CType(resources.GetObject("buttonImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.buttonImages.TransparentColor = System.Drawing.Color.Transparent
    Me.buttonImages.Images.SetKeyName(0, "glyph-backg-normal.png")
    Me.buttonImages.Images.SetKeyName(1, "glyph-backg-hover.png")
    Me.buttonImages.Images.SetKeyName(2, "glyph-backg-pressed.png")
    '
    'Immagini
    '
    Me.Immagini.ImageStream = CType(resources.GetObject("Immagini.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
    Me.Immagini.Images.SetKeyName(0, "add24.png")
    Me.Immagini.Images.SetKeyName(1, "remove24.png")
    Me.Immagini.InsertGalleryImage("movedown_16x16.png", "images/arrows/movedown_16x16.png", DevExpress.Images.ImageResourceCache.Default.GetImage("images/arrows/movedown_16x16.png"), 2)
    Me.Immagini.Images.SetKeyName(2, "movedown_16x16.png")
    Me.Immagini.InsertGalleryImage("moveup_16x16.png", "images/arrows/moveup_16x16.png", DevExpress.Images.ImageResourceCache.Default.GetImage("images/arrows/moveup_16x16.png"), 3)
    Me.Immagini.Images.SetKeyName(3, "moveup_16x16.png")
    Me.Immagini.InsertGalleryImage("customizegrid_16x16.png", "grayscaleimages/grid/customizegrid_16x16.png", DevExpress.Images.ImageResourceCache.Default.GetImage("grayscaleimages/grid/customizegrid_16x16.png"), 4)
    Me.Immagini.Images.SetKeyName(4, "customizegrid_16x16.png")
    '
    'CsAlbero1
    '
    Me.CsAlbero1.BackColor = System.Drawing.Color.White
    Me.CsAlbero1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.CsAlbero1.Location = New System.Drawing.Point(0, 10)
    Me.CsAlbero1.Margin = New System.Windows.Forms.Padding(0, 10, 0, 0)
    Me.CsAlbero1.Name = "CsAlbero1"
    Me.CsAlbero1.Size = New System.Drawing.Size(685, 398)
    Me.CsAlbero1.TabIndex = 0
    '
    'CEditorAlberi
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.White
    Me.Controls.Add(Me.TableLayoutPanel2)
    Me.Name = "CEditorAlberi"
    Me.Size = New System.Drawing.Size(685, 448)
    Me.TableLayoutPanel2.ResumeLayout(False)
    Me.TableLayoutPanel1.ResumeLayout(False)
    Me.TableLayoutPanel1.PerformLayout()
    CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.Immagini, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents CsAlbero1 As CSAlbero
    Private WithEvents buttonImages As System.Windows.Forms.ImageList
  Friend WithEvents Immagini As DevExpress.Utils.ImageCollection
  Friend WithEvents TableLayoutPanel2 As Windows.Forms.TableLayoutPanel
  Friend WithEvents TextEdit1 As DevExpress.XtraEditors.ComboBoxEdit
  Friend WithEvents TableLayoutPanel1 As Windows.Forms.TableLayoutPanel
  Friend WithEvents Label1 As Windows.Forms.Label
End Class
