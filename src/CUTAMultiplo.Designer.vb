<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CUTAMultiplo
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
        Me.CheckedComboBoxEdit1 = New DevExpress.XtraEditors.CheckedComboBoxEdit()
        CType(Me.CheckedComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CheckedComboBoxEdit1
        '
        Me.CheckedComboBoxEdit1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckedComboBoxEdit1.Location = New System.Drawing.Point(0, 0)
        Me.CheckedComboBoxEdit1.Name = "CheckedComboBoxEdit1"
        Me.CheckedComboBoxEdit1.Properties.Appearance.Font = New System.Drawing.Font("Calibri", 8.25!)
        Me.CheckedComboBoxEdit1.Properties.Appearance.ForeColor = System.Drawing.Color.Silver
        Me.CheckedComboBoxEdit1.Properties.Appearance.Options.UseFont = True
        Me.CheckedComboBoxEdit1.Properties.Appearance.Options.UseForeColor = True
        Me.CheckedComboBoxEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CheckedComboBoxEdit1.Properties.LookAndFeel.SkinName = "Visual Studio 2013 Light"
        Me.CheckedComboBoxEdit1.Properties.LookAndFeel.UseDefaultLookAndFeel = False
        Me.CheckedComboBoxEdit1.Size = New System.Drawing.Size(442, 20)
        Me.CheckedComboBoxEdit1.TabIndex = 0
        '
        'CUTAMultiplo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Controls.Add(Me.CheckedComboBoxEdit1)
        Me.Name = "CUTAMultiplo"
        Me.Size = New System.Drawing.Size(442, 105)
        CType(Me.CheckedComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CheckedComboBoxEdit1 As DevExpress.XtraEditors.CheckedComboBoxEdit

End Class
