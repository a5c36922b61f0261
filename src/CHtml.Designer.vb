<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CHtml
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
        Me.components = New System.ComponentModel.Container()
        Me.TextEdit1 = New DevExpress.XtraRichEdit.RichEditControl()
        Me.BM = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar1 = New DevExpress.XtraBars.Bar()
        Me.barStaticItem1 = New DevExpress.XtraBars.BarStaticItem()
        Me.barButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.barCheckItem1 = New DevExpress.XtraBars.BarCheckItem()
        Me.barCheckItem2 = New DevExpress.XtraBars.BarCheckItem()
        Me.BarAndDockingController1 = New DevExpress.XtraBars.BarAndDockingController(Me.components)
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.BM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarAndDockingController1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TextEdit1
        '
        Me.TextEdit1.ActiveViewType = DevExpress.XtraRichEdit.RichEditViewType.Simple
        Me.TextEdit1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.TextEdit1.Location = New System.Drawing.Point(57, 132)
        Me.TextEdit1.LookAndFeel.SkinName = "Foggy"
        Me.TextEdit1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.TextEdit1.MenuManager = Me.BM
        Me.TextEdit1.Name = "TextEdit1"
        Me.TextEdit1.Options.Comments.ShowAllAuthors = False
        Me.TextEdit1.Options.Comments.Visibility = DevExpress.XtraRichEdit.RichEditCommentVisibility.Hidden
        Me.TextEdit1.Options.Printing.PrintPreviewFormKind = DevExpress.XtraRichEdit.PrintPreviewFormKind.Simple
        Me.TextEdit1.Size = New System.Drawing.Size(234, 141)
        Me.TextEdit1.TabIndex = 5
        Me.TextEdit1.Text = "RichEditControl1"
        Me.TextEdit1.Unit = DevExpress.Office.DocumentUnit.Millimeter
        '
        'BM
        '
        Me.BM.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar1})
        Me.BM.Controller = Me.BarAndDockingController1
        Me.BM.DockControls.Add(Me.barDockControlTop)
        Me.BM.DockControls.Add(Me.barDockControlBottom)
        Me.BM.DockControls.Add(Me.barDockControlLeft)
        Me.BM.DockControls.Add(Me.barDockControlRight)
        Me.BM.Form = Me
        Me.BM.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.barStaticItem1, Me.barCheckItem1, Me.barCheckItem2, Me.barButtonItem1, Me.barButtonItem2})
        Me.BM.MainMenu = Me.Bar1
        Me.BM.MaxItemId = 5
        '
        'Bar1
        '
        Me.Bar1.BarName = "Custom 2"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 0
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DirectCast(Me.barStaticItem1, DevExpress.XtraBars.BarItem)), New DevExpress.XtraBars.LinkPersistInfo(DirectCast(Me.barButtonItem2, DevExpress.XtraBars.BarItem)), New DevExpress.XtraBars.LinkPersistInfo(DirectCast(Me.barButtonItem1, DevExpress.XtraBars.BarItem), True), New DevExpress.XtraBars.LinkPersistInfo(DirectCast(Me.barCheckItem1, DevExpress.XtraBars.BarItem)), New DevExpress.XtraBars.LinkPersistInfo(DirectCast(Me.barCheckItem2, DevExpress.XtraBars.BarItem))})
        Me.Bar1.OptionsBar.AllowDelete = True
        Me.Bar1.OptionsBar.AllowQuickCustomization = False
        Me.Bar1.OptionsBar.DisableClose = True
        Me.Bar1.OptionsBar.DisableCustomization = True
        Me.Bar1.OptionsBar.DrawDragBorder = False
        Me.Bar1.OptionsBar.MinHeight = 25
        Me.Bar1.OptionsBar.MultiLine = True
        Me.Bar1.OptionsBar.UseWholeRow = True
        Me.Bar1.Text = "Custom 2"
        '
        'barStaticItem1
        '
        Me.barStaticItem1.Caption = "barStaticItem1"
        Me.barStaticItem1.Id = 0
        Me.barStaticItem1.Name = "barStaticItem1"
        Me.barStaticItem1.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'barButtonItem2
        '
        Me.barButtonItem2.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.barButtonItem2.Caption = "Clear"
        Me.barButtonItem2.Id = 4
        Me.barButtonItem2.Name = "barButtonItem2"
        '
        'barButtonItem1
        '
        Me.barButtonItem1.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.barButtonItem1.Caption = "Edit"
        Me.barButtonItem1.Id = 3
        Me.barButtonItem1.Name = "barButtonItem1"
        '
        'barCheckItem1
        '
        Me.barCheckItem1.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.barCheckItem1.BindableChecked = True
        Me.barCheckItem1.Caption = "WEB"
        Me.barCheckItem1.Checked = True
        Me.barCheckItem1.Id = 1
        Me.barCheckItem1.Name = "barCheckItem1"
        '
        'barCheckItem2
        '
        Me.barCheckItem2.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.barCheckItem2.Caption = "HTML"
        Me.barCheckItem2.Id = 2
        Me.barCheckItem2.Name = "barCheckItem2"
        '
        'BarAndDockingController1
        '
        Me.BarAndDockingController1.LookAndFeel.SkinName = "Foggy"
        Me.BarAndDockingController1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.BarAndDockingController1.PropertiesBar.AllowLinkLighting = False
        Me.BarAndDockingController1.PropertiesBar.DefaultGlyphSize = New System.Drawing.Size(16, 16)
        Me.BarAndDockingController1.PropertiesBar.DefaultLargeGlyphSize = New System.Drawing.Size(32, 32)
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(1, 1)
        Me.barDockControlTop.Size = New System.Drawing.Size(899, 25)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(1, 339)
        Me.barDockControlBottom.Size = New System.Drawing.Size(899, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(1, 26)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 313)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(900, 26)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 313)
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.LabelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl1.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.LabelControl1.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Me.LabelControl1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl1.Location = New System.Drawing.Point(482, 257)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(113, 16)
        Me.LabelControl1.TabIndex = 6
        Me.LabelControl1.Text = "LabelControl1"
        Me.LabelControl1.Visible = False
        '
        'CHtml
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.TextEdit1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "CHtml"
        Me.Padding = New System.Windows.Forms.Padding(1)
        Me.Size = New System.Drawing.Size(901, 340)
        CType(Me.BM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarAndDockingController1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextEdit1 As DevExpress.XtraRichEdit.RichEditControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents BM As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barStaticItem1 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents barCheckItem1 As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents barCheckItem2 As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents BarAndDockingController1 As DevExpress.XtraBars.BarAndDockingController
    Friend WithEvents barButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barButtonItem2 As DevExpress.XtraBars.BarButtonItem

End Class
