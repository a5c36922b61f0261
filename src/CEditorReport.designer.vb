<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CEditorReport
    Inherits System.Windows.Forms.UserControl

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CEditorReport))
        Me.CTabella1 = New Zenrerex.CTabella()
        Me.SuspendLayout()
        '
        'CTabella1
        '
        Me.CTabella1.AltezzaControllo = -1
        Me.CTabella1.AnchorC = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CTabella1.BackColor = System.Drawing.Color.White
        Me.CTabella1.Bloccato = False
        Me.CTabella1.Campo = Nothing
        Me.CTabella1.Cella = Nothing
        Me.CTabella1.Chiave = ""
        Me.CTabella1.ChiaviEspressioni = CType(resources.GetObject("CTabella1.ChiaviEspressioni"), System.Collections.Generic.Dictionary(Of String, Object))
        Me.CTabella1.ChiaviTrigger = CType(resources.GetObject("CTabella1.ChiaviTrigger"), System.Collections.Generic.Dictionary(Of String, Object))
        Me.CTabella1.ColonneBloccate = False
        Me.CTabella1.ColoreBordo = System.Drawing.Color.Silver
        Me.CTabella1.ColoreCampo = System.Drawing.Color.Empty
        Me.CTabella1.ColoreEtichetta = System.Drawing.Color.Empty
        Me.CTabella1.ColoreSfondoCampo = System.Drawing.Color.Empty
        Me.CTabella1.ContenitoreScroll = Nothing
        Me.CTabella1.DisattivaSelezione = False
        Me.CTabella1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CTabella1.DockC = System.Windows.Forms.DockStyle.Fill
        Me.CTabella1.Editabile = True
        Me.CTabella1.Etichetta = ""
        Me.CTabella1.EvidenziaSelezione = False
        Me.CTabella1.FontCampo = Nothing
        Me.CTabella1.FontEtichetta = Nothing
        Me.CTabella1.HeightC = 470
        Me.CTabella1.LeftC = 10
        Me.CTabella1.Location = New System.Drawing.Point(10, 10)
        Me.CTabella1.Margin = New System.Windows.Forms.Padding(0)
        Me.CTabella1.Margini = New System.Windows.Forms.Padding(0)
        Me.CTabella1.MODATT = False
        Me.CTabella1.Name = "CTabella1"
        Me.CTabella1.NomeTabella = ""
        Me.CTabella1.Obbligatorio = False
        Me.CTabella1.PaginaTab = Nothing
        Me.CTabella1.SelezioneMultipla = False
        Me.CTabella1.Size = New System.Drawing.Size(764, 470)
        Me.CTabella1.TabellaDati = Nothing
        Me.CTabella1.TabellaDB = Nothing
        Me.CTabella1.TabIndex = 0
        Me.CTabella1.TopC = 10
        Me.CTabella1.VisibleC = True
        Me.CTabella1.Visualizzabile = True
        Me.CTabella1.VisualizzaBottoneGuida = False
        Me.CTabella1.VisualizzaBottoneTabella = True
        Me.CTabella1.VisualizzaBottoneVideo = False
        Me.CTabella1.VisualizzaBottoni = True
        Me.CTabella1.VisualizzaBottoniSettaggi = True
        Me.CTabella1.WidthC = 764
        '
        'CEditorReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CTabella1)
        Me.Name = "CEditorReport"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.Size = New System.Drawing.Size(784, 490)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CTabella1 As CTabella
End Class
