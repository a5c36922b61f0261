' A dialog for creating or entering a 24-character encryption key. Setting TipoInserimento picks
' the labels and either pre-fills a generated key or clears the field. Confirming checks the key,
' stores it on Sistema, and on first setup updates the table and queues its rows for sync. It then
' saves the settings and sets Confermato before closing. The caller must set Sistema, and
' NomeTabella for first setup, before confirming.
Imports System.Windows.Forms
Imports Newtonsoft.Json

Friend Class FChiaveCifratura
	Public Enum Tipo
		Nessuno
		PrimaVolta
		InserimentoChiave
	End Enum
	Public Sistema As CSistema = Nothing
	Public NomeTabella As String = ""
	Public Confermato As Boolean = False

	Private _Tipo As Tipo = Tipo.Nessuno
    ''' <summary>
    ''' The setter writes to Label1 and TextEdit1, so set it only after construction; Nessuno leaves
    ''' the controls as they are.
    ''' </summary>
    Public Property TipoInserimento As Tipo
        Get
            Return _Tipo
        End Get
        Set
            _Tipo = Value
            If _Tipo = Tipo.PrimaVolta Then
                Label1.Text = MMain.NT.TR("DESC1ACRIPT")
                Label2.Text = MMain.NT.TR("DESC1BCRIPT")

                ' A GUID without hyphens has 32 hex characters, and the first 24 are kept to match
                ' the length checked on confirm.
                Me.TextEdit1.Text = Replace(System.Guid.NewGuid.ToString, "-", "").Substring(0, 24)
            End If
            If _Tipo = Tipo.InserimentoChiave Then
                Label1.Text = MMain.NT.TR("DESC1ACRIPT")
                Label2.Text = MMain.NT.TR("DESC2ACRIPT")

                Me.TextEdit1.Text = ""
                ' Hides the editor's first two buttons, so the user must type an existing key.
                Me.TextEdit1.Properties.Buttons(0).Visible = False
                Me.TextEdit1.Properties.Buttons(1).Visible = False
            End If
        End Set
    End Property
    Public Sub New()

		' Chiamata richiesta da Progettazione Windows Form.
		InitializeComponent()
        Me.PictureBox1.Image = My.Resources.Resources.risk_128
        Me.LookAndFeel.SkinName = MMain.SkinFinestra

		' Aggiungere eventuali inizializzazioni dopo la chiamata a InitializeComponent().
		Me.NavSI.Caption = MMain.NT.TR("OK")
		Me.NavNO.Caption = MMain.NT.TR("INTERRUPT")
	End Sub
	''' <summary>
	''' Shows the error through MMain.FM when it exists, otherwise in a message box.
	''' </summary>
	Private Sub VisualizzaErrore(Errore As String)
		If Not IsNothing(MMain.FM) Then
			MMain.FM.VisualizzaErrore(Errore)
			Exit Sub
		End If

		MMain.NT.CBOX(Errore, FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
	End Sub
	Private Sub NavSI_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavSI.ElementClick
		Try
			If Me.TextEdit1.Text = "" Then
				VisualizzaErrore(MMain.NT.TR("INSERTKEY"))
				Exit Sub
			End If
			If Me.TextEdit1.Text.Length <> 24 Then
				VisualizzaErrore(MMain.NT.TR("INSERT24KEY"))
				Exit Sub
			End If

			' The key is accepted only if encrypting this fixed text gives a non-empty result that
			' decrypts back to the same text.
			Dim Check = "ABCDE"

			Dim ValoreCriptato As String = MMain.NT.CRIPTA(Check, Me.TextEdit1.Text)
			If ValoreCriptato = "" Then
				VisualizzaErrore(MMain.NT.TR("INVALIDKEY"))
				Exit Sub
			End If

			Dim Ris As String = MMain.NT.DECRIPTA(ValoreCriptato, Me.TextEdit1.Text)
			If Check <> Ris Then
				VisualizzaErrore(MMain.NT.TR("INVALIDKEY"))
				Exit Sub
			End If

			' The key is assigned before the SQL update and the settings save, so it stays on
			' Sistema even if those steps fail.
			Sistema.ChiaveCifratura = Me.TextEdit1.Text

			' The tid update and the sync queue of the table's rows run only on first setup (entering a
			' key names no table); if the update fails, nothing is queued and the settings are not saved.
			If _Tipo = Tipo.PrimaVolta Then
				If Not Me.Sistema.EseguiSQL("UPDATE " & Me.NomeTabella & " SET tid=" & MMain.NT.NTID, MMain.Errore, "K1", False) Then
					VisualizzaErrore(MMain.Errore.MessaggioErrore)
					Exit Sub
				End If
			End If

			If _Tipo = Tipo.PrimaVolta Then MMain.DB.SalvaMultiInSyncBox(MMain.NT.Sistema, Me.NomeTabella, "SELECT gguid FROM " & Me.NomeTabella, 0) 'Mettiamo tutti in sync-box

			If Not MMain.NT.SalvaSettaggiMCP(MMain.NT.AccountMCP, MMain.NT.CNMCP, MMain.Errore) Then
				VisualizzaErrore(MMain.Errore.MessaggioErrore)
				Exit Sub
			End If

			' This is reached only when every step succeeds; any exception shows its message and
			' leaves the dialog open.
			Confermato = True
			Me.Close()
		Catch ex As Exception
			VisualizzaErrore(ex.Message)
		End Try
	End Sub

	Private Sub TextEdit1_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TextEdit1.ButtonPressed
		' Tag 0 makes a new key the same way as first setup, and Tag 1 copies the current text to
		' the clipboard.
		If e.Button.Tag = 0 Then 'Genera
            Me.TextEdit1.Text = Replace(System.Guid.NewGuid.ToString, "-", "").Substring(0, 24)
		End If
		If e.Button.Tag = 1 Then 'Copia negli appunti
            My.Computer.Clipboard.SetText(Me.TextEdit1.Text)
		End If
	End Sub

	''' <summary>
	''' Despite its name, this handles NavNO's click and closes without confirming.
	''' </summary>
	Private Sub NavNO_Disposed(sender As Object, e As EventArgs) Handles NavNO.ElementClick
		Confermato = False
		Me.Close()
	End Sub
End Class
