<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CWebView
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.CBoxWebView1 = New CBoxWebView()
        Me.SuspendLayout()
        '
        'CBoxWebView1
        '
        Me.CBoxWebView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CBoxWebView1.Location = New System.Drawing.Point(15, 15)
        Me.CBoxWebView1.Name = "CBoxWebView1"
        Me.CBoxWebView1.Size = New System.Drawing.Size(964, 555)
        Me.CBoxWebView1.TabIndex = 1
        '
        'CWebView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CBoxWebView1)
        Me.Name = "CWebView"
        Me.Padding = New System.Windows.Forms.Padding(15)
        Me.Size = New System.Drawing.Size(994, 585)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CBoxWebView1 As CBoxWebView
End Class
