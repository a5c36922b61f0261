<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CSottoTabella
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        TextEdit1 = New DevExpress.XtraEditors.ButtonEdit()
        CType(TextEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Appearance.Font = New Font("Arial", 10F)
        LabelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        LabelControl1.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        LabelControl1.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        LabelControl1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        LabelControl1.Location = New Point(68, 38)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Size(113, 16)
        LabelControl1.TabIndex = 4
        LabelControl1.Text = "LabelControl1"
        ' 
        ' TextEdit1
        ' 
        TextEdit1.Location = New Point(200, 35)
        TextEdit1.Name = "TextEdit1"
        TextEdit1.Properties.Appearance.BorderColor = Color.Silver
        TextEdit1.Properties.Appearance.Font = New Font("Arial", 10F)
        TextEdit1.Properties.Appearance.Options.UseBorderColor = True
        TextEdit1.Properties.Appearance.Options.UseFont = True
        TextEdit1.Properties.AutoHeight = False
        TextEdit1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        TextEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Delete), New DevExpress.XtraEditors.Controls.EditorButton(), New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Down)})
        TextEdit1.Properties.LookAndFeel.SkinName = "Visual Studio 2013 Light"
        TextEdit1.Properties.LookAndFeel.UseDefaultLookAndFeel = False
        TextEdit1.Size = New Size(247, 22)
        TextEdit1.TabIndex = 5
        ' 
        ' CSottoTabella
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        BackColor = Color.White
        Controls.Add(LabelControl1)
        Controls.Add(TextEdit1)
        Name = "CSottoTabella"
        Size = New Size(514, 93)
        CType(TextEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)

    End Sub

    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents TextEdit1 As DevExpress.XtraEditors.ButtonEdit

End Class
