<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CPromemoria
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
    'Può essere modificata tramite Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim AccordionContextButton1 As DevExpress.XtraBars.Navigation.AccordionContextButton = New DevExpress.XtraBars.Navigation.AccordionContextButton()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CPromemoria))
        Me.AccordionControl2 = New DevExpress.XtraBars.Navigation.AccordionControl()
        Me.AccordionControlElement5 = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        CType(Me.AccordionControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AccordionControl2
        '
        Me.AccordionControl2.AllowItemSelection = True
        Me.AccordionControl2.Appearance.Group.Disabled.Font = New System.Drawing.Font("Arial", 11.0!)
        Me.AccordionControl2.Appearance.Group.Disabled.Options.UseFont = True
        Me.AccordionControl2.Appearance.Group.Hovered.Font = New System.Drawing.Font("Arial", 11.0!)
        Me.AccordionControl2.Appearance.Group.Hovered.Options.UseFont = True
        Me.AccordionControl2.Appearance.Group.Normal.Font = New System.Drawing.Font("Arial", 11.0!)
        Me.AccordionControl2.Appearance.Group.Normal.Options.UseFont = True
        Me.AccordionControl2.Appearance.Group.Pressed.Font = New System.Drawing.Font("Arial", 11.0!)
        Me.AccordionControl2.Appearance.Group.Pressed.Options.UseFont = True
        Me.AccordionControl2.Appearance.Item.Disabled.Font = New System.Drawing.Font("Arial", 11.0!)
        Me.AccordionControl2.Appearance.Item.Disabled.Options.UseFont = True
        Me.AccordionControl2.Appearance.Item.Hovered.Font = New System.Drawing.Font("Arial", 11.0!)
        Me.AccordionControl2.Appearance.Item.Hovered.Options.UseFont = True
        Me.AccordionControl2.Appearance.Item.Normal.Font = New System.Drawing.Font("Arial", 11.0!)
        Me.AccordionControl2.Appearance.Item.Normal.Options.UseFont = True
        Me.AccordionControl2.Appearance.Item.Pressed.Font = New System.Drawing.Font("Arial", 11.0!)
        Me.AccordionControl2.Appearance.Item.Pressed.Options.UseFont = True
        Me.AccordionControl2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.AccordionControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AccordionControl2.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.AccordionControlElement5})
        Me.AccordionControl2.GroupHeight = 36
        Me.AccordionControl2.ItemHeight = 36
        Me.AccordionControl2.Location = New System.Drawing.Point(0, 0)
        Me.AccordionControl2.LookAndFeel.SkinName = "Foggy"
        Me.AccordionControl2.LookAndFeel.UseDefaultLookAndFeel = False
        Me.AccordionControl2.Margin = New System.Windows.Forms.Padding(0)
        Me.AccordionControl2.Name = "AccordionControl2"
        Me.AccordionControl2.ScrollBarMode = DevExpress.XtraBars.Navigation.ScrollBarMode.Touch
        Me.AccordionControl2.Size = New System.Drawing.Size(302, 313)
        Me.AccordionControl2.TabIndex = 1
        Me.AccordionControl2.Text = "AccordionControl2"
        '
        'AccordionControlElement5
        '
        Me.AccordionControlElement5.Appearance.Disabled.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.AccordionControlElement5.Appearance.Disabled.Options.UseFont = True
        Me.AccordionControlElement5.Appearance.Hovered.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.AccordionControlElement5.Appearance.Hovered.Options.UseFont = True
        Me.AccordionControlElement5.Appearance.Normal.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.AccordionControlElement5.Appearance.Normal.ForeColor = System.Drawing.Color.DimGray
        Me.AccordionControlElement5.Appearance.Normal.Options.UseFont = True
        Me.AccordionControlElement5.Appearance.Normal.Options.UseForeColor = True
        Me.AccordionControlElement5.Appearance.Pressed.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.AccordionControlElement5.Appearance.Pressed.Options.UseFont = True
        AccordionContextButton1.Glyph = CType(resources.GetObject("AccordionContextButton1.Glyph"), System.Drawing.Image)
        AccordionContextButton1.Id = New System.Guid("750e3aea-c520-4196-a649-c2b97eaeb6f8")
        AccordionContextButton1.Name = "AccordionContextButton"
        AccordionContextButton1.Visibility = DevExpress.Utils.ContextItemVisibility.Visible
        Me.AccordionControlElement5.ContextButtons.Add(AccordionContextButton1)
        Me.AccordionControlElement5.Name = "AccordionControlElement5"
        Me.AccordionControlElement5.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.AccordionControlElement5.Tag = 1
        Me.AccordionControlElement5.Text = "Promemoria"
        '
        'CPromemoria
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Controls.Add(Me.AccordionControl2)
        Me.Name = "CPromemoria"
        Me.Size = New System.Drawing.Size(302, 313)
        CType(Me.AccordionControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AccordionControl2 As DevExpress.XtraBars.Navigation.AccordionControl
    Friend WithEvents AccordionControlElement5 As DevExpress.XtraBars.Navigation.AccordionControlElement
End Class
