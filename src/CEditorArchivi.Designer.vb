<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CEditorArchivi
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CEditorArchivi))
        Me.CTabella5 = New Zenrerex.CTabella()
        Me.SuspendLayout()
        '
        'CTabella5
        '
        Me.CTabella5.AltezzaControllo = -1
        Me.CTabella5.AnchorC = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CTabella5.BackColor = System.Drawing.Color.White
        Me.CTabella5.Bloccato = False
        Me.CTabella5.Campo = Nothing
        Me.CTabella5.Cella = Nothing
        Me.CTabella5.Chiave = ""
        Me.CTabella5.ChiaviEspressioni = CType(resources.GetObject("CTabella5.ChiaviEspressioni"), System.Collections.Generic.Dictionary(Of String, Object))
        Me.CTabella5.ChiaviTrigger = CType(resources.GetObject("CTabella5.ChiaviTrigger"), System.Collections.Generic.Dictionary(Of String, Object))
        Me.CTabella5.ColonneBloccate = False
        Me.CTabella5.ColoreBordo = System.Drawing.Color.Empty
        Me.CTabella5.ColoreCampo = System.Drawing.Color.Empty
        Me.CTabella5.ColoreEtichetta = System.Drawing.Color.Empty
        Me.CTabella5.ColoreSfondoCampo = System.Drawing.Color.Empty
        Me.CTabella5.ContenitoreScroll = Nothing
        Me.CTabella5.DisattivaSelezione = False
        Me.CTabella5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CTabella5.DockC = System.Windows.Forms.DockStyle.Fill
        Me.CTabella5.Editabile = True
        Me.CTabella5.Etichetta = ""
        Me.CTabella5.EvidenziaSelezione = False
        Me.CTabella5.FontCampo = Nothing
        Me.CTabella5.FontEtichetta = Nothing
        Me.CTabella5.HeightC = 438
        Me.CTabella5.LeftC = 10
        Me.CTabella5.Location = New System.Drawing.Point(10, 10)
        Me.CTabella5.Margin = New System.Windows.Forms.Padding(10)
        Me.CTabella5.Margini = New System.Windows.Forms.Padding(10)
        Me.CTabella5.MODATT = False
        Me.CTabella5.Name = "CTabella5"
        Me.CTabella5.NomeTabella = ""
        Me.CTabella5.Obbligatorio = False
        Me.CTabella5.PaginaTab = Nothing
        Me.CTabella5.SelezioneMultipla = False
        Me.CTabella5.Size = New System.Drawing.Size(738, 438)
        Me.CTabella5.TabellaDati = Nothing
        Me.CTabella5.TabellaDB = Nothing
        Me.CTabella5.TabIndex = 2
        Me.CTabella5.TopC = 10
        Me.CTabella5.VisibleC = True
        Me.CTabella5.Visualizzabile = True
        Me.CTabella5.VisualizzaBottoneGuida = False
        Me.CTabella5.VisualizzaBottoneTabella = True
        Me.CTabella5.VisualizzaBottoneVideo = False
        Me.CTabella5.VisualizzaBottoni = True
        Me.CTabella5.VisualizzaBottoniSettaggi = False
        Me.CTabella5.WidthC = 738
        '
        'CEditorArchivi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.CTabella5)
        Me.Name = "CEditorArchivi"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.Size = New System.Drawing.Size(758, 458)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CTabella5 As CTabella
End Class
