<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CEditorSezioni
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CEditorSezioni))
        Me.CTabella4 = New Zenrerex.CTabella()
        Me.SuspendLayout()
        '
        'CTabella4
        '
        Me.CTabella4.AltezzaControllo = -1
        Me.CTabella4.AnchorC = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CTabella4.BackColor = System.Drawing.Color.White
        Me.CTabella4.Bloccato = False
        Me.CTabella4.Campo = Nothing
        Me.CTabella4.Cella = Nothing
        Me.CTabella4.Chiave = ""
        Me.CTabella4.ChiaviEspressioni = CType(resources.GetObject("CTabella4.ChiaviEspressioni"), System.Collections.Generic.Dictionary(Of String, Object))
        Me.CTabella4.ChiaviTrigger = CType(resources.GetObject("CTabella4.ChiaviTrigger"), System.Collections.Generic.Dictionary(Of String, Object))
        Me.CTabella4.ColonneBloccate = False
        Me.CTabella4.ColoreBordo = System.Drawing.Color.Empty
        Me.CTabella4.ColoreCampo = System.Drawing.Color.Empty
        Me.CTabella4.ColoreEtichetta = System.Drawing.Color.Empty
        Me.CTabella4.ColoreSfondoCampo = System.Drawing.Color.Empty
        Me.CTabella4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CTabella4.DockC = System.Windows.Forms.DockStyle.Fill
        Me.CTabella4.Editabile = True
        Me.CTabella4.Etichetta = ""
        Me.CTabella4.EvidenziaSelezione = False
        Me.CTabella4.FontCampo = Nothing
        Me.CTabella4.FontEtichetta = Nothing
        Me.CTabella4.HeightC = 396
        Me.CTabella4.LeftC = 10
        Me.CTabella4.Location = New System.Drawing.Point(10, 10)
        Me.CTabella4.Margin = New System.Windows.Forms.Padding(0)
        Me.CTabella4.Margini = New System.Windows.Forms.Padding(0)
        Me.CTabella4.Name = "CTabella4"
        Me.CTabella4.NomeTabella = ""
        Me.CTabella4.Obbligatorio = False
        Me.CTabella4.SelezioneMultipla = False
        Me.CTabella4.Size = New System.Drawing.Size(602, 396)
        Me.CTabella4.TabellaDati = Nothing
        Me.CTabella4.TabellaDB = Nothing
        Me.CTabella4.TabIndex = 2
        Me.CTabella4.TopC = 10
        Me.CTabella4.VisibleC = True
        Me.CTabella4.Visualizzabile = True
        Me.CTabella4.VisualizzaBottoni = True
        Me.CTabella4.VisualizzaBottoniSettaggi = False
        Me.CTabella4.WidthC = 602
        '
        'CEditorSezioni
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.Controls.Add(Me.CTabella4)
        Me.Name = "CEditorModuli"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.Size = New System.Drawing.Size(622, 416)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CTabella4 As Zenrerex.CTabella
End Class
