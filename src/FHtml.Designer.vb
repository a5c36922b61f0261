<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FHtml
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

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

    'Editor HTML con una barra: salva, collegamenti (nota, web, record, script, menu, Zenrerex, sezione, campo, immagine), vista WEB/HTML.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TextEdit1 = New DevExpress.XtraRichEdit.RichEditControl()
        Me.BM = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar2 = New DevExpress.XtraBars.Bar()
        Me.BarAndDockingController1 = New DevExpress.XtraBars.BarAndDockingController(Me.components)
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem() : Me.BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem3 = New DevExpress.XtraBars.BarButtonItem() : Me.BarButtonItem4 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem5 = New DevExpress.XtraBars.BarButtonItem() : Me.BarButtonItem6 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem7 = New DevExpress.XtraBars.BarButtonItem() : Me.BarButtonItem8 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem9 = New DevExpress.XtraBars.BarButtonItem() : Me.BarButtonItem10 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem11 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarCheckItem1 = New DevExpress.XtraBars.BarCheckItem() : Me.BarCheckItem2 = New DevExpress.XtraBars.BarCheckItem()
        CType(Me.BM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarAndDockingController1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Dim voci() As DevExpress.XtraBars.BarItem = {BarButtonItem2, BarButtonItem1, BarButtonItem3, BarButtonItem4, BarButtonItem5, BarButtonItem6,
            BarButtonItem7, BarButtonItem8, BarButtonItem9, BarButtonItem10, BarButtonItem11, BarCheckItem1, BarCheckItem2}
        Dim etichette() As String = {"Salva", "Link", "Nota", "Web", "Record", "Script", "Menu", "Zenrerex", "Sezione", "Campo", "Immagine", "WEB", "HTML"}
        For i As Integer = 0 To voci.Length - 1
            If TypeOf voci(i) Is DevExpress.XtraBars.BarButtonItem Then
                CType(voci(i), DevExpress.XtraBars.BarButtonItem).Caption = etichette(i)
                CType(voci(i), DevExpress.XtraBars.BarButtonItem).Id = i
            Else
                CType(voci(i), DevExpress.XtraBars.BarCheckItem).Caption = etichette(i)
                CType(voci(i), DevExpress.XtraBars.BarCheckItem).Id = i
                CType(voci(i), DevExpress.XtraBars.BarCheckItem).Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
            End If
        Next
        Me.BarButtonItem1.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        Me.BarCheckItem1.Checked = True
        '
        'BM
        '
        Me.BM.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar2})
        Me.BM.Controller = Me.BarAndDockingController1
        Me.BM.DockControls.Add(Me.barDockControlTop)
        Me.BM.DockControls.Add(Me.barDockControlBottom)
        Me.BM.DockControls.Add(Me.barDockControlLeft)
        Me.BM.DockControls.Add(Me.barDockControlRight)
        Me.BM.Form = Me
        Me.BM.Items.AddRange(voci)
        Me.BM.MainMenu = Me.Bar2
        Me.BM.MaxItemId = voci.Length
        Me.Bar2.BarName = "Custom 2"
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.LinksPersistInfo.AddRange(voci.Select(Function(v) New DevExpress.XtraBars.LinkPersistInfo(v)).ToArray())
        Me.Bar2.OptionsBar.UseWholeRow = True
        Me.Bar2.Text = "Custom 2"
        Me.barDockControlTop.Dock = DockStyle.Top
        Me.barDockControlBottom.Dock = DockStyle.Bottom
        Me.barDockControlLeft.Dock = DockStyle.Left
        Me.barDockControlRight.Dock = DockStyle.Right
        '
        'TextEdit1
        '
        Me.TextEdit1.Dock = DockStyle.Fill
        Me.TextEdit1.MenuManager = Me.BM
        Me.TextEdit1.Name = "TextEdit1"
        Me.TextEdit1.Options.Comments.Visibility = DevExpress.XtraRichEdit.RichEditCommentVisibility.Hidden
        '
        'FHtml
        '
        Me.ClientSize = New System.Drawing.Size(900, 600)
        Me.Controls.Add(Me.TextEdit1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "FHtml"
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "HTML"
        CType(Me.BM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarAndDockingController1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
