<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CESezioneMobile
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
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
        Me.Contenitore = New DevExpress.XtraEditors.XtraScrollableControl()
        Me.PannelloContenitore = New System.Windows.Forms.Panel()
        Me.Contenitore.SuspendLayout()
        Me.SuspendLayout()
        '
        'Contenitore
        '
        Me.Contenitore.AlwaysScrollActiveControlIntoView = False
        Me.Contenitore.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.Contenitore.Appearance.Options.UseBackColor = True
        Me.Contenitore.Controls.Add(Me.PannelloContenitore)
        Me.Contenitore.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Contenitore.Location = New System.Drawing.Point(0, 0)
        Me.Contenitore.LookAndFeel.SkinName = "Foggy"
        Me.Contenitore.LookAndFeel.UseDefaultLookAndFeel = False
        Me.Contenitore.Margin = New System.Windows.Forms.Padding(0)
        Me.Contenitore.Name = "Contenitore"
        Me.Contenitore.Size = New System.Drawing.Size(767, 434)
        Me.Contenitore.TabIndex = 0
        '
        'PannelloContenitore
        '
        Me.PannelloContenitore.Dock = System.Windows.Forms.DockStyle.Top
        Me.PannelloContenitore.Location = New System.Drawing.Point(0, 0)
        Me.PannelloContenitore.Name = "PannelloContenitore"
        Me.PannelloContenitore.Size = New System.Drawing.Size(767, 339)
        Me.PannelloContenitore.TabIndex = 0
        '
        'CESezioneMobile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.Contenitore)
        Me.Name = "CESezioneMobile"
        Me.Size = New System.Drawing.Size(767, 434)
        Me.Contenitore.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Contenitore As DevExpress.XtraEditors.XtraScrollableControl
    Friend WithEvents PannelloContenitore As System.Windows.Forms.Panel

End Class
