<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CReportScriptAZ
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TableLayoutPanel12 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.Contenitore = New DevExpress.XtraEditors.XtraScrollableControl()
        Me.TileNavPane3 = New DevExpress.XtraBars.Navigation.TileNavPane()
        Me.NavButton8 = New DevExpress.XtraBars.Navigation.NavButton()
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
        Me.TableLayoutPanel12.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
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
        Me.SuspendLayout()
        '
        'TableLayoutPanel12
        '
        Me.TableLayoutPanel12.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel12.ColumnCount = 3
        Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
        Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
        Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel12.Controls.Add(Me.TableLayoutPanel7, 1, 1)
        Me.TableLayoutPanel12.Controls.Add(Me.XtraTabControl3, 0, 1)
        Me.TableLayoutPanel12.Controls.Add(Me.PanelControl3, 2, 1)
        Me.TableLayoutPanel12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel12.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel12.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel12.Name = "TableLayoutPanel12"
        Me.TableLayoutPanel12.RowCount = 2
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel12.Size = New System.Drawing.Size(1297, 469)
        Me.TableLayoutPanel12.TabIndex = 21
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
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(285, 439)
        Me.TableLayoutPanel7.TabIndex = 22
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
        Me.Contenitore.Size = New System.Drawing.Size(285, 414)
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
        Me.TileNavPane3.DefaultCategory.Name = "TileNavCategory2"
        Me.TileNavPane3.DefaultCategory.OptionsDropDown.BackColor = System.Drawing.Color.Empty
        Me.TileNavPane3.DefaultCategory.OwnerCollection = Nothing
        Me.TileNavPane3.DefaultCategory.Tile.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        Me.TileNavPane3.DefaultCategory.Tile.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.Default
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
        'XtraTabControl3
        '
        Me.XtraTabControl3.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.XtraTabControl3.BorderStylePage = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.XtraTabControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraTabControl3.HeaderLocation = DevExpress.XtraTab.TabHeaderLocation.Left
        Me.XtraTabControl3.HeaderOrientation = DevExpress.XtraTab.TabOrientation.Vertical
        Me.XtraTabControl3.Location = New System.Drawing.Point(15, 15)
        Me.XtraTabControl3.LookAndFeel.SkinName = "Foggy"
        Me.XtraTabControl3.LookAndFeel.UseDefaultLookAndFeel = False
        Me.XtraTabControl3.Margin = New System.Windows.Forms.Padding(15, 0, 0, 15)
        Me.XtraTabControl3.Name = "XtraTabControl3"
        Me.XtraTabControl3.SelectedTabPage = Me.XtraTabPage12
        Me.XtraTabControl3.Size = New System.Drawing.Size(285, 439)
        Me.XtraTabControl3.TabIndex = 17
        Me.XtraTabControl3.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage12, Me.XtraTabPage13, Me.XtraTabPage14})
        '
        'XtraTabPage12
        '
        Me.XtraTabPage12.Controls.Add(Me.AccordionControl3)
        Me.XtraTabPage12.Name = "XtraTabPage12"
        Me.XtraTabPage12.Size = New System.Drawing.Size(259, 435)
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
        Me.AccordionControl3.ShowFilterControl = DevExpress.XtraBars.Navigation.ShowFilterControl.Always
        Me.AccordionControl3.Size = New System.Drawing.Size(259, 435)
        Me.AccordionControl3.TabIndex = 14
        Me.AccordionControl3.Text = "AccordionControl3"
        '
        'XtraTabPage13
        '
        Me.XtraTabPage13.Controls.Add(Me.AccordionControl9)
        Me.XtraTabPage13.Name = "XtraTabPage13"
        Me.XtraTabPage13.Size = New System.Drawing.Size(259, 435)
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
        Me.AccordionControl9.ShowFilterControl = DevExpress.XtraBars.Navigation.ShowFilterControl.Always
        Me.AccordionControl9.Size = New System.Drawing.Size(259, 435)
        Me.AccordionControl9.TabIndex = 15
        Me.AccordionControl9.Text = "AccordionControl9"
        '
        'XtraTabPage14
        '
        Me.XtraTabPage14.Controls.Add(Me.AccordionControl10)
        Me.XtraTabPage14.Name = "XtraTabPage14"
        Me.XtraTabPage14.Size = New System.Drawing.Size(259, 435)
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
        Me.AccordionControl10.ShowFilterControl = DevExpress.XtraBars.Navigation.ShowFilterControl.Always
        Me.AccordionControl10.Size = New System.Drawing.Size(259, 435)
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
        Me.PanelControl3.Size = New System.Drawing.Size(667, 439)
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
        Me.TableLayoutPanel13.Size = New System.Drawing.Size(663, 435)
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
        Me.TileNavPane5.DefaultCategory.Name = "TileNavCategory1"
        Me.TileNavPane5.DefaultCategory.OptionsDropDown.BackColor = System.Drawing.Color.Empty
        Me.TileNavPane5.DefaultCategory.OwnerCollection = Nothing
        Me.TileNavPane5.DefaultCategory.Tile.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        Me.TileNavPane5.DefaultCategory.Tile.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.Default
        Me.TileNavPane5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TileNavPane5.Location = New System.Drawing.Point(0, 0)
        Me.TileNavPane5.Margin = New System.Windows.Forms.Padding(0)
        Me.TileNavPane5.Name = "TileNavPane5"
        Me.TileNavPane5.OptionsPrimaryDropDown.BackColor = System.Drawing.Color.Empty
        Me.TileNavPane5.OptionsSecondaryDropDown.BackColor = System.Drawing.Color.Empty
        Me.TileNavPane5.Size = New System.Drawing.Size(663, 25)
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
        Me.TableLayoutPanel14.Size = New System.Drawing.Size(663, 410)
        Me.TableLayoutPanel14.TabIndex = 0
        '
        'CReportScriptAZ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel12)
        Me.Name = "CReportScriptAZ"
        Me.Size = New System.Drawing.Size(1297, 469)
        Me.TableLayoutPanel12.ResumeLayout(False)
        Me.TableLayoutPanel7.ResumeLayout(False)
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
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel12 As Windows.Forms.TableLayoutPanel
    Friend WithEvents PanelControl3 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents TableLayoutPanel13 As Windows.Forms.TableLayoutPanel
    Friend WithEvents TileNavPane5 As DevExpress.XtraBars.Navigation.TileNavPane
    Friend WithEvents NavButton9 As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents NavButton10 As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents NavButton14 As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents TableLayoutPanel14 As Windows.Forms.TableLayoutPanel
    Friend WithEvents XtraTabControl3 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage12 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents AccordionControl3 As DevExpress.XtraBars.Navigation.AccordionControl
    Friend WithEvents XtraTabPage13 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents AccordionControl9 As DevExpress.XtraBars.Navigation.AccordionControl
    Friend WithEvents XtraTabPage14 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents AccordionControl10 As DevExpress.XtraBars.Navigation.AccordionControl
    Friend WithEvents TableLayoutPanel7 As Windows.Forms.TableLayoutPanel
    Friend WithEvents Contenitore As DevExpress.XtraEditors.XtraScrollableControl
    Friend WithEvents TileNavPane3 As DevExpress.XtraBars.Navigation.TileNavPane
    Friend WithEvents NavButton8 As DevExpress.XtraBars.Navigation.NavButton
    Public WithEvents RC As New FastColoredTextBoxNS.FastColoredTextBox
    Public mnav As New FastColoredTextBoxNS.DocumentMap
End Class
