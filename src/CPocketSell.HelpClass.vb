' Builds a help panel for one scripting method described by JSON, and also provides image, JSON
' and rewind-file helpers. CreaHelpLUA stacks labels, separators and read-only sample editors top
' to bottom inside a scrollable container, measuring each text with CalcolaAltezzaLabel so the
' next block starts just below it. It records every control it creates in the caller's list, so
' that the next call can remove them. The ScalaImmagine overloads, AdattaImmagine, TipoImmagine
' and BufferImmagine convert, shrink and serialise images. SalvaPreAntipacchettoCampo packs a
' field's so_fields rows and hands them to SalvaPacchettoRewind, which writes them to a per-system
' folder and appends an entry to register.json there.
Imports System.IO
Imports DevExpress.XtraEditors
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Friend Class CPocketSell


	''' <summary>
	''' ControlliHelp carries the controls built by the previous call between calls; the two label
	''' arguments are reused on every call and are never put in that list, so they are never
	''' disposed here.
	''' </summary>
	Public Sub CreaHelpLUA(ByVal Contenitore As XtraScrollableControl, ByVal Oggetto As JObject, ByVal Metodo As JObject, ByVal Etichetta_Oggetto As System.Windows.Forms.Label, ByVal Etichetta_Metodo As System.Windows.Forms.Label, ByRef ControlliHelp As List(Of System.Windows.Forms.Control))

		Dim c As Control

		Dim DescrizioneFunzione As String
		Dim NoteFunzione As String

		' Removes and disposes the last panel's controls before building a new one, so controls
		' and their fonts do not pile up in the container. The list is cleared afterwards so that
		' the same controls are not disposed twice.
		For Each c In ControlliHelp
			Contenitore.Controls.Remove(c)
			c.Dispose()
		Next
		ControlliHelp.Clear()

		' Picks the JSON keys for description and notes by language; any language other than it,
		' fr or es falls back to the _en keys.
		DescrizioneFunzione = "desc_it"
		NoteFunzione = "note_it"

		If MMain.NT.Lingua = "it" Then
			DescrizioneFunzione = "desc_it"
			NoteFunzione = "note_it"
		ElseIf MMain.NT.Lingua = "fr" Then
			DescrizioneFunzione = "desc_fr"
			NoteFunzione = "note_fr"
		ElseIf MMain.NT.Lingua = "es" Then
			DescrizioneFunzione = "desc_es"
			NoteFunzione = "note_es"
		Else
			DescrizioneFunzione = "desc_en"
			NoteFunzione = "note_en"
		End If

		' Each key read from Metodo, Oggetto or a param must be present, because indexing a
		' missing key yields Nothing and ToString then throws.
		Contenitore.Controls.Add(Etichetta_Oggetto)
		Etichetta_Oggetto.Text = Oggetto("name").ToString
		Etichetta_Metodo.Text = "  > " & Metodo("name").ToString
		Etichetta_Oggetto.Width = Contenitore.Width - 30
		Etichetta_Metodo.Width = Contenitore.Width - 30
		Etichetta_Oggetto.Visible = True
		Etichetta_Metodo.Visible = True

		' The Tag stores the text the method label offers for insertion: format_insert when it is
		' non-empty, otherwise format.
		If Metodo("format_insert").ToString <> "" Then
			Etichetta_Metodo.Tag = Metodo("format_insert").ToString
		Else
			Etichetta_Metodo.Tag = Metodo("format").ToString
		End If


		'DESCRIZIONE
		Dim lblDescrizione As New Label
		lblDescrizione.AutoSize = False
		lblDescrizione.Font = New Font("Arial", 9)
		lblDescrizione.Top = Etichetta_Metodo.Top + Etichetta_Metodo.Height + 5
		lblDescrizione.Left = 10
		lblDescrizione.Width = Contenitore.Width - 30
		' Height is measured at the label's fixed width, so long descriptions wrap into a taller
		' label instead of being clipped.
		lblDescrizione.Height = MMain.NT.CalcolaAltezzaLabel(Metodo(DescrizioneFunzione).ToString, lblDescrizione.Font, lblDescrizione.Width)
		lblDescrizione.Text = Metodo(DescrizioneFunzione).ToString
		Contenitore.Controls.Add(lblDescrizione)
		ControlliHelp.Add(lblDescrizione)


		Dim icLinea As New PictureBox
		icLinea.Left = 10
		icLinea.Width = Contenitore.Width - 30
		icLinea.Height = 2
		icLinea.Top = lblDescrizione.Top + lblDescrizione.Height + 5
		icLinea.BackColor = Color.Gray
		Contenitore.Controls.Add(icLinea)
		ControlliHelp.Add(icLinea)

		' yLast is the layout cursor: the bottom edge of the last block placed. Every following
		' section starts a fixed gap below it.
		Dim yLast As Integer = icLinea.Top


		'RitornoFunzione
		If Metodo("returns").ToString <> "" Then

			' This row appears only when returns is non-empty. A caption column 80 pixels wide
			' sits beside a value column that fills the rest of the width less 20.
			Dim lblRitornoFunzione As New Label
			lblRitornoFunzione.AutoSize = False
			lblRitornoFunzione.Font = New Font("Arial", 9, FontStyle.Bold)
			lblRitornoFunzione.Top = icLinea.Top + 10
			lblRitornoFunzione.Left = 10
			lblRitornoFunzione.Width = 80
			lblRitornoFunzione.Height = MMain.NT.CalcolaAltezzaLabel(MMain.NT.TR("TYPEVALUELUA"), lblRitornoFunzione.Font, lblRitornoFunzione.Width)
			lblRitornoFunzione.Text = MMain.NT.TR("TYPEVALUELUA")
			Contenitore.Controls.Add(lblRitornoFunzione)
			ControlliHelp.Add(lblRitornoFunzione)


			Dim lblCampoRitornoFunzione As New Label
			lblCampoRitornoFunzione.AutoSize = False
			lblCampoRitornoFunzione.Font = New Font("Arial", 9)
			lblCampoRitornoFunzione.Top = lblRitornoFunzione.Top
			lblCampoRitornoFunzione.Left = lblRitornoFunzione.Left + lblRitornoFunzione.Width
			lblCampoRitornoFunzione.Width = Contenitore.Width - lblCampoRitornoFunzione.Left - 20
			lblCampoRitornoFunzione.Height = MMain.NT.CalcolaAltezzaLabel(Metodo("returns").ToString, lblCampoRitornoFunzione.Font, lblCampoRitornoFunzione.Width) + 5
			lblCampoRitornoFunzione.Text = Metodo("returns").ToString
			Contenitore.Controls.Add(lblCampoRitornoFunzione)
			ControlliHelp.Add(lblCampoRitornoFunzione)

			' The cursor takes the taller of the two columns, so a long return text or a wrapped
			' caption never overlaps the format row.
			yLast = Math.Max(lblRitornoFunzione.Top + lblRitornoFunzione.Height, lblCampoRitornoFunzione.Top + lblCampoRitornoFunzione.Height)

		End If

		'FORMATO
		Dim lblFormato As New Label
		' The format row is always shown, even when format is empty; the caption column is also 80
		' pixels wide.
		lblFormato.AutoSize = False
		lblFormato.Font = New Font("Arial", 9, FontStyle.Bold)
		lblFormato.Top = yLast + 10
		lblFormato.Left = 10
		lblFormato.Width = 80
		lblFormato.Height = MMain.NT.CalcolaAltezzaLabel(MMain.NT.TR("FORMATLUA"), lblFormato.Font, lblFormato.Width)
		lblFormato.Text = MMain.NT.TR("FORMATLUA")
		Contenitore.Controls.Add(lblFormato)
		ControlliHelp.Add(lblFormato)


		Dim lblCampoFormato As New Label
		lblCampoFormato.AutoSize = False
		lblCampoFormato.Font = New Font("Arial", 9)
		lblCampoFormato.Top = lblFormato.Top
		lblCampoFormato.Left = lblFormato.Left + lblFormato.Width
		lblCampoFormato.Width = Contenitore.Width - lblCampoFormato.Left - 20
		lblCampoFormato.Height = MMain.NT.CalcolaAltezzaLabel(Metodo("format").ToString, lblCampoFormato.Font, lblCampoFormato.Width) + 5
		lblCampoFormato.Text = Metodo("format").ToString
		Contenitore.Controls.Add(lblCampoFormato)
		ControlliHelp.Add(lblCampoFormato)


		yLast = lblCampoFormato.Top + lblCampoFormato.Height + 5


		'PARAMETRI
		If Metodo("params").Count > 0 Then
			' The grey header bar is drawn only when params has at least one element; each element
			' must be a JSON object.
			Dim lblParametri As New Label
			lblParametri.AutoSize = False
			lblParametri.Font = New Font("Arial", 9, FontStyle.Bold)
			lblParametri.Top = yLast
			lblParametri.BackColor = Color.LightGray
			lblParametri.Left = 10
			lblParametri.Height = 25
			lblParametri.TextAlign = ContentAlignment.MiddleLeft
			lblParametri.Width = Contenitore.Width - 30
			lblParametri.Text = MMain.NT.TR("PARAMETER")
			Contenitore.Controls.Add(lblParametri)
			ControlliHelp.Add(lblParametri)

			yLast = lblParametri.Top + lblParametri.Height + 5

			' Each parameter gets a bold "name (type)" line, with its description directly below.
			' The cursor then moves 5 pixels past the description.
			For Each pm As JObject In Metodo("params")

				Dim lblCampoNomeParametro As New Label
				lblCampoNomeParametro.AutoSize = False
				lblCampoNomeParametro.Font = New Font("Arial", 9, FontStyle.Bold)
				lblCampoNomeParametro.Top = yLast
				lblCampoNomeParametro.Left = 10
				lblCampoNomeParametro.Width = Contenitore.Width - 30
				lblCampoNomeParametro.Height = MMain.NT.CalcolaAltezzaLabel(pm("name").ToString & " (" & pm("type").ToString & ")", lblCampoNomeParametro.Font, lblCampoNomeParametro.Width)
				lblCampoNomeParametro.Text = pm("name").ToString & " (" & pm("type").ToString & ")"
				Contenitore.Controls.Add(lblCampoNomeParametro)
				ControlliHelp.Add(lblCampoNomeParametro)

				Dim lblCampoDescrizioneParametro As New Label
				lblCampoDescrizioneParametro.AutoSize = False
				lblCampoDescrizioneParametro.Font = New Font("Arial", 9)
				lblCampoDescrizioneParametro.Top = lblCampoNomeParametro.Top + lblCampoNomeParametro.Height
				lblCampoDescrizioneParametro.Left = 10
				lblCampoDescrizioneParametro.Width = Contenitore.Width - 30
				lblCampoDescrizioneParametro.Height = MMain.NT.CalcolaAltezzaLabel(pm(DescrizioneFunzione).ToString, lblCampoDescrizioneParametro.Font, lblCampoDescrizioneParametro.Width) + 5
				lblCampoDescrizioneParametro.Text = pm(DescrizioneFunzione).ToString
				Contenitore.Controls.Add(lblCampoDescrizioneParametro)
				ControlliHelp.Add(lblCampoDescrizioneParametro)

				yLast = lblCampoDescrizioneParametro.Top + lblCampoDescrizioneParametro.Height + 5
			Next

		End If

		'NOTE
		If Metodo(NoteFunzione).ToString <> "" Then

			' The notes header and text appear only when the note key for the chosen language
			' holds non-empty text.
			Dim lblNote As New Label
			lblNote.AutoSize = False
			lblNote.Font = New Font("Arial", 9, FontStyle.Bold)
			lblNote.Top = yLast
			lblNote.BackColor = Color.LightGray
			lblNote.Left = 10
			lblNote.Height = 25
			lblNote.TextAlign = ContentAlignment.MiddleLeft
			lblNote.Width = Contenitore.Width - 30
			lblNote.Text = MMain.NT.TR("NOTE")
			Contenitore.Controls.Add(lblNote)
			ControlliHelp.Add(lblNote)

			Dim lblCampoNote As New Label
			lblCampoNote.AutoSize = False
			lblCampoNote.Font = New Font("Arial", 9)
			lblCampoNote.Top = lblNote.Top + lblNote.Height
			lblCampoNote.Left = 10
			lblCampoNote.Width = Contenitore.Width - 30
			lblCampoNote.Height = MMain.NT.CalcolaAltezzaLabel(Metodo(NoteFunzione).ToString, lblCampoNote.Font, lblCampoNote.Width) + 5
			lblCampoNote.Text = Metodo(NoteFunzione).ToString
			Contenitore.Controls.Add(lblCampoNote)
			ControlliHelp.Add(lblCampoNote)

			yLast = lblCampoNote.Top + lblCampoNote.Height + 5

		End If

		'ESEMPIO
		If Metodo("samples").Count > 0 Then
			' Examples get a grey header and then one editor per entry in samples, each read from
			' that entry's sample key.
			Dim lblLUA As New Label
			lblLUA.AutoSize = False
			lblLUA.Font = New Font("Arial", 9, FontStyle.Bold)
			lblLUA.Top = yLast
			lblLUA.BackColor = Color.LightGray
			lblLUA.Left = 10
			lblLUA.Height = 25
			lblLUA.TextAlign = ContentAlignment.MiddleLeft
			lblLUA.Width = Contenitore.Width - 30
			lblLUA.Text = MMain.NT.TR("EXAMPLELUA")
			Contenitore.Controls.Add(lblLUA)
			ControlliHelp.Add(lblLUA)

			yLast = lblLUA.Top + lblLUA.Height + 10

			For Each smp As JObject In Metodo("samples")

				Dim mTxt As New MemoEdit

				' A read-only MemoEdit with no scroll bars or wrapping displays the code sample in
				' a monospaced font; its height comes from measuring the text, plus 20 pixels of
				' padding.
				mTxt.AutoSize = False
				mTxt.Font = New System.Drawing.Font("Courier New", 8.0)
				mTxt.Top = yLast
				mTxt.ReadOnly = True
				mTxt.Properties.ScrollBars = ScrollBars.None
				mTxt.Left = 10
				mTxt.Properties.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
				mTxt.Width = Contenitore.Width - 30
				mTxt.Height = MMain.NT.CalcolaAltezzaLabel(smp("sample").ToString, mTxt.Font, mTxt.Width) + 20
				mTxt.Text = smp("sample").ToString
				Contenitore.Controls.Add(mTxt)
				ControlliHelp.Add(mTxt)

				yLast = mTxt.Top + mTxt.Height + 10

			Next

		End If

	End Sub


	''' <summary>
	''' Measures on a throwaway 1x1 bitmap's Graphics so no visible control is needed. The width
	''' limit makes the text wrap, and the height is rounded up, so 31.2 becomes 32.
	''' </summary>
	Public Function CalcolaAltezzaLabel(ByVal testo As String, ByVal Font As Font, ByVal larghezza As Integer) As Integer
		Using BM As New Bitmap(1, 1)
			Using g As Graphics = Graphics.FromImage(BM)
				Return CInt(Math.Ceiling(g.MeasureString(testo, Font, larghezza).Height))
			End Using
		End Using
	End Function


	''' <summary>
	''' Returns Nothing when Valore is not a String, or is "", "[]" or "{}", or fails to parse as a
	''' JSON object; for example, a non-empty array throws and ends up as Nothing.
	''' </summary>
	Public Function ConvertiInDizionario(ByVal Valore As Object) As Dictionary(Of String, Object)

		Dim Dizionario As Dictionary(Of String, Object)

		Try
			If TypeOf (Valore) IsNot String Then Return Nothing
			If Valore = "" Or Valore = "[]" Or Valore = "{}" Then Return Nothing

			' With Object as the value type, Newtonsoft leaves nested objects and arrays as
			' JObject and JArray values rather than dictionaries.
			Dizionario = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(CType(Valore, String))

			Return Dizionario
		Catch ex As Exception
			Return Nothing
		End Try

	End Function


	''' <summary>
	''' Decodes the bytes into an Image and passes it on to the Image overload.
	''' </summary>
	Public Function ScalaImmagine(ByVal ImmagineIniziale As Byte(), ByVal Altezza As Integer, ByVal Larghezza As Integer, Optional ByVal SfondoBianco As Boolean = False) As Bitmap
		Dim imgExist As System.Drawing.Image = System.Drawing.Image.FromStream(New MemoryStream(ImmagineIniziale))
		Return ScalaImmagine(imgExist, Larghezza, Altezza, SfondoBianco)

	End Function


	''' <summary>
	''' Copies the Image into a new Bitmap, then lets AdattaImmagine decide whether any shrinking is
	''' needed.
	''' </summary>
	Public Function ScalaImmagine(ByVal ImmagineIniziale As System.Drawing.Image, ByVal Altezza As Integer, ByVal Larghezza As Integer, Optional ByVal SfondoBianco As Boolean = False) As Bitmap
		Dim immagineScalata As New Bitmap(ImmagineIniziale)

		Return AdattaImmagine(immagineScalata, Larghezza, Altezza, SfondoBianco)
	End Function


	' The image shrunk to fit Altezza x Larghezza keeping its proportions; SfondoBianco centres it on a white canvas of exactly that size.
	Public Function ScalaImmagine(ByVal ImmagineIniziale As Bitmap, ByVal Altezza As Integer, ByVal Larghezza As Integer, Optional ByVal SfondoBianco As Boolean = False) As Bitmap
		' The smaller of the two ratios keeps both sides inside the box. For a 400x200 source in a
		' 100x100 box, the ratio is min(0.25, 0.5) = 0.25, giving 100x50.
		Dim Fattore As Double = Math.Min(Larghezza / ImmagineIniziale.Width, Altezza / ImmagineIniziale.Height)
		' Each side is at least 1 pixel, so a tiny ratio cannot yield a zero-sized bitmap.
		Dim W As Integer = Math.Max(1, CInt(ImmagineIniziale.Width * Fattore)), H As Integer = Math.Max(1, CInt(ImmagineIniziale.Height * Fattore))
		' Without SfondoBianco the canvas is exactly W x H; with it, the canvas is the full box
		' size.
		Dim Risultato As New Bitmap(If(SfondoBianco, Larghezza, W), If(SfondoBianco, Altezza, H))
		Using G As Graphics = Graphics.FromImage(Risultato)
			If SfondoBianco Then G.Clear(Color.White)
			G.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
			' Centring offsets use integer division. In the 400x200 example on a 100x100 white
			' canvas, the image is drawn at (0, 25); without the white canvas, both offsets are 0.
			G.DrawImage(ImmagineIniziale, (Risultato.Width - W) \ 2, (Risultato.Height - H) \ 2, W, H)
		End Using
		Return Risultato
	End Function

	''' <summary>
	''' Zero means "derive from the other side". The image is scaled only when it exceeds the
	''' target, so smaller images come back unchanged, and any exception also returns the input.
	''' </summary>
	Public Function AdattaImmagine(ByVal ImmagineIniziale As Bitmap, ByVal TargetHeight As Integer, ByVal TargetWidth As Integer, Optional ByVal SfondoBianco As Boolean = False) As Bitmap

		Try


			' With both sides at zero there is nothing to fit to, so the input is returned as is.
			If TargetHeight = 0 And TargetWidth = 0 Then Return ImmagineIniziale

			' Width follows from height and the aspect ratio. A 400x200 image with TargetHeight
			' 100 gets TargetWidth = CInt(100 * 2) = 200.
			If TargetWidth = 0 And TargetHeight > 0 Then
				If ImmagineIniziale.Width >= ImmagineIniziale.Height Then
					TargetWidth = CInt(TargetHeight * (ImmagineIniziale.Width / ImmagineIniziale.Height))
				Else
					TargetWidth = CInt(TargetHeight * (ImmagineIniziale.Width / ImmagineIniziale.Height))
				End If
			End If

			' Height follows from width in the same way; a 400x200 image with TargetWidth 100 gets
			' TargetHeight 50.
			If TargetWidth > 0 And TargetHeight = 0 Then
				If ImmagineIniziale.Width >= ImmagineIniziale.Height Then
					TargetHeight = CInt(TargetWidth * (ImmagineIniziale.Height / ImmagineIniziale.Width))
				Else
					TargetHeight = CInt(TargetWidth * (ImmagineIniziale.Height / ImmagineIniziale.Width))
				End If
			End If

			' Shrinks only if either side is too large; in the example, 400 > 200, so the Bitmap
			' overload yields 200x100.
			If ImmagineIniziale.Width > TargetWidth Or ImmagineIniziale.Height > TargetHeight Then
				Return MMain.NT.ScalaImmagine(ImmagineIniziale, TargetHeight, TargetWidth, SfondoBianco)
			Else
				Return ImmagineIniziale
			End If

		Catch ex As Exception
			Return ImmagineIniziale
		End Try


	End Function


	''' <summary>
	''' Encodes the image into a byte array using the format chosen by TipoImmagine.
	''' </summary>
	Public Function BufferImmagine(ByVal Immagine As Image) As Byte()
		Dim ms As New MemoryStream
		Immagine.Save(ms, MMain.NT.TipoImmagine(Immagine))
		Return ms.ToArray()
	End Function


	''' <summary>
	''' Matches the image's raw format to one of the known encoders, and uses JPEG for anything
	''' unrecognised.
	''' </summary>
	Public Function TipoImmagine(ByVal Immagine As Image) As System.Drawing.Imaging.ImageFormat
		If Drawing.Imaging.ImageFormat.Jpeg.Equals(Immagine.RawFormat) Then
			Return Drawing.Imaging.ImageFormat.Jpeg
		ElseIf Drawing.Imaging.ImageFormat.Gif.Equals(Immagine.RawFormat) Then
			Return Drawing.Imaging.ImageFormat.Gif
		ElseIf Drawing.Imaging.ImageFormat.Tiff.Equals(Immagine.RawFormat) Then
			Return Drawing.Imaging.ImageFormat.Tiff
		ElseIf Drawing.Imaging.ImageFormat.Png.Equals(Immagine.RawFormat) Then
			Return Drawing.Imaging.ImageFormat.Png
		ElseIf Drawing.Imaging.ImageFormat.Bmp.Equals(Immagine.RawFormat) Then
			Return Drawing.Imaging.ImageFormat.Bmp
		ElseIf Drawing.Imaging.ImageFormat.MemoryBmp.Equals(Immagine.RawFormat) Then
			If Immagine.PixelFormat = Drawing.Imaging.PixelFormat.Format32bppArgb Then
				Return Drawing.Imaging.ImageFormat.Png
			Else
				Return Drawing.Imaging.ImageFormat.Jpeg
			End If
		Else
			Return Drawing.Imaging.ImageFormat.Jpeg
		End If
	End Function

	''' <summary>
	''' Any exception is swallowed. The outcome of the save is left in MMain.Errore rather than
	''' returned.
	''' </summary>
	Public Sub SalvaPreAntipacchettoCampo(ByVal Sistema As CSistema, ByVal Campo As CDati.CCampo)

		Try

			Dim Pacchetto As New Dictionary(Of String, Object)
			Pacchetto.Add("fields", New List(Of Object))

			' Single quotes in the table and field names are doubled so that an apostrophe does
			' not end the SQL literal early.
			Dim dt As DataTable = Sistema.Tabella("SELECT * FROM so_fields where tablename='" & Replace(Campo.NomeTabella, "'", "''") & "' and fieldname='" & Replace(Campo.NomeCampo, "'", "''") & "'")

			For Each dr As DataRow In dt.Rows
				Dim Record As New Dictionary(Of String, Object)

				For Each dc As DataColumn In dt.Columns
					' Every column of each so_fields row becomes a key in its own dictionary, with
					' the value passed through MMain.DB.ControllaNull first.
					Record.Add(dc.ColumnName, MMain.DB.ControllaNull(dc, dr.Item(dc.ColumnName)))
				Next

				Pacchetto("fields").Add(Record)
			Next


			' The packet holds a single key, fields, listing those row dictionaries; the
			' description names the table and field.
			MMain.NT.SalvaPacchettoRewind(Sistema, Pacchetto, TR("MODIFYFIELD2") & " (" & Campo.NomeTabella & "-" & Campo.NomeCampo & ")", MMain.Errore)


		Catch ex As Exception

		End Try

	End Sub


	''' <summary>
	''' Returns True only when both the packet file and the updated register are written; otherwise
	''' the error code and message are set in errore.
	''' </summary>
	Public Function SalvaPacchettoRewind(ByVal Sistema As CSistema, ByVal Pacchetto As Dictionary(Of String, Object), ByVal Descrizione As String, ByRef errore As CErrore) As Boolean

		' Resetting first means that a successful call leaves no earlier error behind in the
		' shared object.
		errore.Reset()

		Try

			' Each system has its own folder under PercorsoRewind, created on first use.
			If Not Directory.Exists(PercorsoRewind & Sistema.NomeSistema) Then Directory.CreateDirectory(PercorsoRewind & Sistema.NomeSistema)

			Dim nomefile As String = PercorsoRewind & Sistema.NomeSistema & "\" & MMain.NT.NTID.ToString & ".zenrerex"

			' The packet file is named after MMain.NT.NTID. It is written before the register is
			' touched, so an entry is added only once its file exists.
			If Not SalvaPacchetto(nomefile, Pacchetto, errore, Nothing) Then Return False


			Dim Registro As List(Of Object)
			' The whole register is read, extended with one record and rewritten. An absent
			' register.json starts as an empty list.
			If File.Exists(PercorsoRewind & Sistema.NomeSistema & "\register.json") Then
				Registro = JsonConvert.DeserializeObject(Of List(Of Object))(File.ReadAllText(PercorsoRewind & Sistema.NomeSistema & "\register.json"))
			Else
				Registro = New List(Of Object)
			End If

			' Each entry stores the NTID under TID, the description under DES and the packet's
			' full path under NF.
			Dim NewRecord As New Dictionary(Of String, Object)
			NewRecord.Add("TID", MMain.NT.NTID)
			NewRecord.Add("DES", Descrizione)
			NewRecord.Add("NF", nomefile)

			Registro.Add(NewRecord)


			Dim regJson As String = JsonConvert.SerializeObject(Registro)
			File.WriteAllText(PercorsoRewind & Sistema.NomeSistema & "\register.json", regJson)

		Catch ex As Exception
			' Any failure, including reading or writing register.json, reports code E365DE with
			' the exception's message and returns False.
			errore.CodiceErrore = "E365DE"
			errore.MessaggioErrore = ex.Message
			Return False
		End Try


		Return True

	End Function


End Class
