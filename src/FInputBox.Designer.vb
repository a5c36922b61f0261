<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FInputBox
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TextEdit1 = New DevExpress.XtraEditors.TextEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TileNavPane1 = New DevExpress.XtraBars.Navigation.TileNavPane()
        Me.NavTesto = New DevExpress.XtraBars.Navigation.NavButton()
        Me.NavSI = New DevExpress.XtraBars.Navigation.NavButton()
        Me.NavNO = New DevExpress.XtraBars.Navigation.NavButton()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TextEdit1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TileNavPane1, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(394, 162)
        Me.TableLayoutPanel1.TabIndex = 8
        '
        'TextEdit1
        '
        Me.TextEdit1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextEdit1.EditValue = "5555"
        Me.TextEdit1.Location = New System.Drawing.Point(10, 73)
        Me.TextEdit1.Margin = New System.Windows.Forms.Padding(10, 6, 10, 10)
        Me.TextEdit1.Name = "TextEdit1"
        Me.TextEdit1.Properties.Appearance.BorderColor = System.Drawing.Color.DodgerBlue
        Me.TextEdit1.Properties.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.TextEdit1.Properties.Appearance.Options.UseBorderColor = True
        Me.TextEdit1.Properties.Appearance.Options.UseFont = True
        Me.TextEdit1.Properties.AutoHeight = False
        Me.TextEdit1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.TextEdit1.Properties.LookAndFeel.SkinName = "Foggy"
        Me.TextEdit1.Properties.LookAndFeel.UseDefaultLookAndFeel = False
        Me.TextEdit1.Size = New System.Drawing.Size(374, 29)
        Me.TextEdit1.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.Label1.Location = New System.Drawing.Point(5, 5)
        Me.Label1.Margin = New System.Windows.Forms.Padding(5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(384, 57)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "la vispa teresa brucava l'erbetta gentil farfalletta mentre andava al mercato a pre" &
    "ndere il gelato"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.TileNavPane1.DefaultCategory.Name = "TileNavCategory1"
        Me.TileNavPane1.DefaultCategory.OptionsDropDown.BackColor = System.Drawing.Color.Empty
        Me.TileNavPane1.DefaultCategory.OwnerCollection = Nothing
        Me.TileNavPane1.DefaultCategory.Tile.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        Me.TileNavPane1.DefaultCategory.Tile.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.[Default]
        Me.TileNavPane1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TileNavPane1.Location = New System.Drawing.Point(0, 112)
        Me.TileNavPane1.Margin = New System.Windows.Forms.Padding(0)
        Me.TileNavPane1.Name = "TileNavPane1"
        Me.TileNavPane1.OptionsPrimaryDropDown.BackColor = System.Drawing.Color.Empty
        Me.TileNavPane1.OptionsSecondaryDropDown.BackColor = System.Drawing.Color.Empty
        Me.TileNavPane1.Size = New System.Drawing.Size(394, 50)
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
        Me.NavSI.Caption = "Ok"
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
        Me.NavNO.Caption = "Annulla"
        Me.NavNO.GlyphAlignment = DevExpress.XtraBars.Navigation.NavButtonAlignment.Right
        Me.NavNO.Name = "NavNO"
        '
        'FInputBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(394, 162)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.LookAndFeel.SkinName = "Foggy"
        Me.LookAndFeel.UseDefaultLookAndFeel = False
        Me.Name = "FInputBox"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FInputBox"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Label1 As Label
    Friend WithEvents TileNavPane1 As DevExpress.XtraBars.Navigation.TileNavPane
    Friend WithEvents NavTesto As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents NavSI As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents NavNO As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents TextEdit1 As DevExpress.XtraEditors.TextEdit
End Class
