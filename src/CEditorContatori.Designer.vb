<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CEditorContatori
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
    'Può essere modificata in Progettazione Windows.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CEditorContatori))
        Me.CTabella6 = New Zenrerex.CTabella()
        Me.SuspendLayout()
        '
        'CTabella6
        '
        Me.CTabella6.AltezzaControllo = -1
        Me.CTabella6.AnchorC = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)), System.Windows.Forms.AnchorStyles)
        Me.CTabella6.BackColor = System.Drawing.Color.White
        Me.CTabella6.Bloccato = False
        Me.CTabella6.Campo = Nothing
        Me.CTabella6.Cella = Nothing
        Me.CTabella6.Chiave = ""
        Me.CTabella6.ChiaviEspressioni = CType(resources.GetObject("CTabella6.ChiaviEspressioni"), System.Collections.Generic.Dictionary(Of String, Object))
        Me.CTabella6.ChiaviTrigger = CType(resources.GetObject("CTabella6.ChiaviTrigger"), System.Collections.Generic.Dictionary(Of String, Object))
        Me.CTabella6.ColonneBloccate = False
        Me.CTabella6.ColoreBordo = System.Drawing.Color.Empty
        Me.CTabella6.ColoreCampo = System.Drawing.Color.Empty
        Me.CTabella6.ColoreEtichetta = System.Drawing.Color.Empty
        Me.CTabella6.ColoreSfondoCampo = System.Drawing.Color.Empty
        Me.CTabella6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CTabella6.DockC = System.Windows.Forms.DockStyle.Fill
        Me.CTabella6.Editabile = True
        Me.CTabella6.Etichetta = ""
        Me.CTabella6.EvidenziaSelezione = False
        Me.CTabella6.FontCampo = Nothing
        Me.CTabella6.FontEtichetta = Nothing
        Me.CTabella6.HeightC = 438
        Me.CTabella6.LeftC = 10
        Me.CTabella6.Location = New System.Drawing.Point(10, 10)
        Me.CTabella6.Margin = New System.Windows.Forms.Padding(10)
        Me.CTabella6.Margini = New System.Windows.Forms.Padding(10)
        Me.CTabella6.Name = "CTabella6"
        Me.CTabella6.NomeTabella = ""
        Me.CTabella6.Obbligatorio = False
        Me.CTabella6.SelezioneMultipla = False
        Me.CTabella6.Size = New System.Drawing.Size(699, 438)
        Me.CTabella6.TabellaDati = Nothing
        Me.CTabella6.TabellaDB = Nothing
        Me.CTabella6.TabIndex = 1
        Me.CTabella6.TopC = 10
        Me.CTabella6.VisibleC = True
        Me.CTabella6.Visualizzabile = True
        Me.CTabella6.VisualizzaBottoni = True
        Me.CTabella6.VisualizzaBottoniSettaggi = False
        Me.CTabella6.WidthC = 699
        '
        'CEditorContatori
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.Controls.Add(Me.CTabella6)
        Me.Name = "CEditorContatori"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.Size = New System.Drawing.Size(719, 458)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CTabella6 As CTabella
End Class
