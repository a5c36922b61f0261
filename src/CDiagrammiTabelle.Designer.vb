<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CDiagrammiTabelle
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CDiagrammiTabelle))
        Me.buttonImages = New System.Windows.Forms.ImageList(Me.components)
        Me.PannelloBottoni = New DevExpress.XtraBars.Docking2010.WindowsUIButtonPanel()
        Me.WindowsUIButtonPanel1 = New DevExpress.XtraBars.Docking2010.WindowsUIButtonPanel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.DiagramControl1 = New DevExpress.XtraDiagram.DiagramControl()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.AccordionControl2 = New DevExpress.XtraBars.Navigation.AccordionControl()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.DiagramControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.AccordionControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'buttonImages
        '
        Me.buttonImages.ImageStream = CType(resources.GetObject("buttonImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.buttonImages.TransparentColor = System.Drawing.Color.Transparent
        Me.buttonImages.Images.SetKeyName(0, "glyph-backg-normal.png")
        Me.buttonImages.Images.SetKeyName(1, "glyph-backg-hover.png")
        Me.buttonImages.Images.SetKeyName(2, "glyph-backg-pressed.png")
        '
        'PannelloBottoni
        '
        Me.PannelloBottoni.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.PannelloBottoni.ButtonBackgroundImages = Me.buttonImages
        Me.PannelloBottoni.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.PannelloBottoni.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PannelloBottoni.Location = New System.Drawing.Point(15, 0)
        Me.PannelloBottoni.Margin = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.PannelloBottoni.Name = "PannelloBottoni"
        Me.PannelloBottoni.Size = New System.Drawing.Size(235, 40)
        Me.PannelloBottoni.TabIndex = 6
        Me.PannelloBottoni.Text = "windowsUIButtonPanel1"
        '
        'WindowsUIButtonPanel1
        '
        Me.WindowsUIButtonPanel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.WindowsUIButtonPanel1.ButtonBackgroundImages = Me.buttonImages
        Me.WindowsUIButtonPanel1.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.WindowsUIButtonPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WindowsUIButtonPanel1.Location = New System.Drawing.Point(265, 0)
        Me.WindowsUIButtonPanel1.Margin = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.WindowsUIButtonPanel1.Name = "WindowsUIButtonPanel1"
        Me.WindowsUIButtonPanel1.Size = New System.Drawing.Size(460, 40)
        Me.WindowsUIButtonPanel1.TabIndex = 7
        Me.WindowsUIButtonPanel1.Text = "windowsUIButtonPanel1"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 250.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.WindowsUIButtonPanel1, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PannelloBottoni, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DiagramControl1, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.PanelControl1, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 10)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(725, 466)
        Me.TableLayoutPanel1.TabIndex = 8
        '
        'DiagramControl1
        '
        Me.DiagramControl1.CanvasSizeMode = DevExpress.Diagram.Core.CanvasSizeMode.Fill
        Me.DiagramControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiagramControl1.DocumentSource = Nothing
        Me.DiagramControl1.FileDialogFilter = "Xml files (*.xml)|*.xml|All files (*.*)|*.*"
        Me.DiagramControl1.Location = New System.Drawing.Point(265, 40)
        Me.DiagramControl1.LookAndFeel.SkinName = "Foggy"
        Me.DiagramControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.DiagramControl1.Margin = New System.Windows.Forms.Padding(15, 0, 15, 15)
        Me.DiagramControl1.Name = "DiagramControl1"
        Me.DiagramControl1.OptionsBehavior.PropertiesPanelVisibility = CType(1, DevExpress.Diagram.Core.PropertiesPanelVisibility)
        Me.DiagramControl1.OptionsBehavior.SkinGallery = CType(1, DevExpress.XtraDiagram.Options.DocumentCapability)
        Me.DiagramControl1.OptionsView.FitToDrawingMargin = New System.Windows.Forms.Padding(10)
        Me.DiagramControl1.OptionsView.PageSize = New System.Drawing.SizeF(800.0!, 600.0!)
        Me.DiagramControl1.OptionsView.ShowGrid = False
        Me.DiagramControl1.OptionsView.ShowRulers = False
        Me.DiagramControl1.SelectedStencils = New DevExpress.Diagram.Core.StencilCollection(New String() {"BasicShapes", "BasicFlowchartShapes"})
        Me.DiagramControl1.Size = New System.Drawing.Size(445, 411)
        Me.DiagramControl1.TabIndex = 10
        Me.DiagramControl1.Text = "DiagramControl1"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.AccordionControl2)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(15, 40)
        Me.PanelControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.PanelControl1.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(235, 411)
        Me.PanelControl1.TabIndex = 11
        '
        'AccordionControl2
        '
        Me.AccordionControl2.AllowItemSelection = True
        Me.AccordionControl2.Appearance.AccordionControl.ForeColor = System.Drawing.Color.Black
        Me.AccordionControl2.Appearance.AccordionControl.Options.UseForeColor = True
        Me.AccordionControl2.Appearance.Group.Disabled.Font = New System.Drawing.Font("Calibri", 11.0!)
        Me.AccordionControl2.Appearance.Group.Disabled.ForeColor = System.Drawing.Color.Black
        Me.AccordionControl2.Appearance.Group.Disabled.Options.UseFont = True
        Me.AccordionControl2.Appearance.Group.Disabled.Options.UseForeColor = True
        Me.AccordionControl2.Appearance.Group.Hovered.Font = New System.Drawing.Font("Calibri", 11.0!)
        Me.AccordionControl2.Appearance.Group.Hovered.ForeColor = System.Drawing.Color.Black
        Me.AccordionControl2.Appearance.Group.Hovered.Options.UseFont = True
        Me.AccordionControl2.Appearance.Group.Hovered.Options.UseForeColor = True
        Me.AccordionControl2.Appearance.Group.Normal.Font = New System.Drawing.Font("Calibri", 11.0!)
        Me.AccordionControl2.Appearance.Group.Normal.ForeColor = System.Drawing.Color.Black
        Me.AccordionControl2.Appearance.Group.Normal.Options.UseFont = True
        Me.AccordionControl2.Appearance.Group.Normal.Options.UseForeColor = True
        Me.AccordionControl2.Appearance.Group.Pressed.Font = New System.Drawing.Font("Calibri", 11.0!)
        Me.AccordionControl2.Appearance.Group.Pressed.ForeColor = System.Drawing.Color.Black
        Me.AccordionControl2.Appearance.Group.Pressed.Options.UseFont = True
        Me.AccordionControl2.Appearance.Group.Pressed.Options.UseForeColor = True
        Me.AccordionControl2.Appearance.Hint.ForeColor = System.Drawing.Color.Black
        Me.AccordionControl2.Appearance.Hint.Options.UseForeColor = True
        Me.AccordionControl2.Appearance.Item.Disabled.Font = New System.Drawing.Font("Calibri", 11.0!)
        Me.AccordionControl2.Appearance.Item.Disabled.ForeColor = System.Drawing.Color.Black
        Me.AccordionControl2.Appearance.Item.Disabled.Options.UseFont = True
        Me.AccordionControl2.Appearance.Item.Disabled.Options.UseForeColor = True
        Me.AccordionControl2.Appearance.Item.Hovered.Font = New System.Drawing.Font("Calibri", 11.0!)
        Me.AccordionControl2.Appearance.Item.Hovered.ForeColor = System.Drawing.Color.Black
        Me.AccordionControl2.Appearance.Item.Hovered.Options.UseFont = True
        Me.AccordionControl2.Appearance.Item.Hovered.Options.UseForeColor = True
        Me.AccordionControl2.Appearance.Item.Normal.Font = New System.Drawing.Font("Calibri", 11.0!)
        Me.AccordionControl2.Appearance.Item.Normal.ForeColor = System.Drawing.Color.Black
        Me.AccordionControl2.Appearance.Item.Normal.Options.UseFont = True
        Me.AccordionControl2.Appearance.Item.Normal.Options.UseForeColor = True
        Me.AccordionControl2.Appearance.Item.Pressed.Font = New System.Drawing.Font("Calibri", 11.0!)
        Me.AccordionControl2.Appearance.Item.Pressed.ForeColor = System.Drawing.Color.Black
        Me.AccordionControl2.Appearance.Item.Pressed.Options.UseFont = True
        Me.AccordionControl2.Appearance.Item.Pressed.Options.UseForeColor = True
        Me.AccordionControl2.Appearance.ItemWithContainer.Disabled.ForeColor = System.Drawing.Color.Black
        Me.AccordionControl2.Appearance.ItemWithContainer.Disabled.Options.UseForeColor = True
        Me.AccordionControl2.Appearance.ItemWithContainer.Hovered.ForeColor = System.Drawing.Color.Black
        Me.AccordionControl2.Appearance.ItemWithContainer.Hovered.Options.UseForeColor = True
        Me.AccordionControl2.Appearance.ItemWithContainer.Normal.ForeColor = System.Drawing.Color.Black
        Me.AccordionControl2.Appearance.ItemWithContainer.Normal.Options.UseForeColor = True
        Me.AccordionControl2.Appearance.ItemWithContainer.Pressed.ForeColor = System.Drawing.Color.Black
        Me.AccordionControl2.Appearance.ItemWithContainer.Pressed.Options.UseForeColor = True
        Me.AccordionControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AccordionControl2.GroupHeight = 36
        Me.AccordionControl2.ItemHeight = 36
        Me.AccordionControl2.Location = New System.Drawing.Point(2, 2)
        Me.AccordionControl2.LookAndFeel.SkinName = "Foggy"
        Me.AccordionControl2.LookAndFeel.UseDefaultLookAndFeel = False
        Me.AccordionControl2.Margin = New System.Windows.Forms.Padding(0)
        Me.AccordionControl2.Name = "AccordionControl2"
        Me.AccordionControl2.ScrollBarMode = CType(0, DevExpress.XtraBars.Navigation.ScrollBarMode)
        Me.AccordionControl2.ShowFilterControl = CType(0, DevExpress.XtraBars.Navigation.ShowFilterControl)
        Me.AccordionControl2.Size = New System.Drawing.Size(231, 407)
        Me.AccordionControl2.TabIndex = 9
        Me.AccordionControl2.Text = "AccordionControl2"
        '
        'CDiagrammiTabelle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "CDiagrammiTabelle"
        Me.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Size = New System.Drawing.Size(725, 476)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.DiagramControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.AccordionControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents buttonImages As ImageList
    Private WithEvents PannelloBottoni As DevExpress.XtraBars.Docking2010.WindowsUIButtonPanel
    Private WithEvents WindowsUIButtonPanel1 As DevExpress.XtraBars.Docking2010.WindowsUIButtonPanel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents AccordionControl2 As DevExpress.XtraBars.Navigation.AccordionControl
    Friend WithEvents DiagramControl1 As DevExpress.XtraDiagram.DiagramControl
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
End Class
