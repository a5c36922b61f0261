<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CRiga
	Inherits Global.System.Windows.Forms.UserControl

	'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
	<Global.System.Diagnostics.DebuggerNonUserCode()> _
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
	Private components As Global.System.ComponentModel.IContainer

	'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
	'Può essere modificata in Progettazione Windows Form.  
	'Non modificarla nell'editor del codice.
	<Global.System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.LA = New System.Windows.Forms.TableLayoutPanel()
		Me.SuspendLayout()
		'
		'LA
		'
		Me.LA.BackColor = System.Drawing.Color.White
		Me.LA.ColumnCount = 1
		Me.LA.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.LA.Dock = System.Windows.Forms.DockStyle.Fill
		Me.LA.Location = New System.Drawing.Point(0, 0)
		Me.LA.Margin = New System.Windows.Forms.Padding(0)
		Me.LA.Name = "LA"
		Me.LA.RowCount = 1
		Me.LA.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.LA.Size = New System.Drawing.Size(30, 26)
		Me.LA.TabIndex = 1
		'
		'CRiga
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.White
		Me.Controls.Add(Me.LA)
		Me.Name = "CRiga"
		Me.Size = New System.Drawing.Size(30, 26)
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents LA As TableLayoutPanel
End Class
