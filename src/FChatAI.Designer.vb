<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FChatAI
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FChatAI))
        Me.CChatAI1 = New Zenrerex.CChatAI()
        Me.SuspendLayout()
        '
        'CChatAI1
        '
        Me.CChatAI1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CChatAI1.Location = New System.Drawing.Point(0, 0)
        Me.CChatAI1.Name = "CChatAI1"
        Me.CChatAI1.Size = New System.Drawing.Size(836, 575)
        Me.CChatAI1.TabIndex = 0
        '
        'FChatAI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(836, 575)
        Me.Controls.Add(Me.CChatAI1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.LookAndFeel.UseDefaultLookAndFeel = False
        Me.MaximizeBox = False
        Me.Name = "FChatAI"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AI"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CChatAI1 As CChatAI
End Class
