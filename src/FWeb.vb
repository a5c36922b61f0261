' Lets a user write a web page as plain HTML text in TestoHtml, with CSS in TestoStile, and embed
' TX Text Control fields that stand for notes, web links, records, scripts, sections and data
' fields. Each insert method opens an FSceltaSuVGriglia dialog, checks its required rows through
' Controllacampilink, and hands a dictionary to CreaCampoTesto. CreaCampoTesto stores that
' dictionary as JSON in the field's Name and shows the label as {{label}}. CreaHtml copies the
' document into TextControl1, turns each field's JSON into inline text, and wraps the plain text
' and the style into an HTML page for the web view or the preview window. The right-click menu
' reopens the matching editor from the field's type code, and the toolbar saves or loads both
' editors as base64 RTF inside a JSON file.
Imports System.ComponentModel
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports TXTextControl
Friend Class FWeb
	''' <summary>
	''' Sets up the skin, icon and background from MMain and initialises the embedded web view at
	''' construction time, so it is ready before the first preview is requested.
	''' </summary>
	Sub New()
		InitializeComponent()
		LookAndFeel.SkinName = MMain.SkinFinestra
		Me.Icon = My.Resources.AppIcon
		Me.BackColor = MMain.NT.ColoreSfondo
		CBoxWebView1.InizializzaWeb()
	End Sub
	''' <summary>
	''' Names of the dialog rows that Controllacampilink requires to be non-empty. Every insert
	''' method clears and refills it before showing its dialog, so it always matches the dialog
	''' currently open. Only one such dialog can be validated at a time.
	''' </summary>
	Private listavalorilink As New List(Of String)
	''' <summary>
	''' Holds the script or menu dialog while it is open. BottoneTestoParametriScript and
	''' PremoImpostaMenu read and write its rows through this field rather than through their own
	''' arguments, so it must be set before those handlers can run.
	''' </summary>
	Private fv As FSceltaSuVGriglia = Nothing

	''' <summary>
	''' The web view is disposed explicitly when the form closes, after it is no longer shown.
	''' </summary>
	Private Sub FWeb_Closed(sender As Object, e As EventArgs) Handles Me.Closed
		CBoxWebView1.Dispose()
	End Sub

	''' <summary>
	''' Loads a starting example: a CSS block with a web font and four coloured squares, and
	''' matching markup. Both editors hold the markup as plain text, which CreaHtml later copies
	''' into the page unchanged.
	''' </summary>
	Private Sub FWeb_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		TestoStile.Text = "@font-face {
    font-family: 'Roboto';
    src: url('roboto.woff') format('woff');
    font-weight: normal;
    font-style: normal;
  }
  .quadrato-container {
    display: flex;
    flex-wrap: wrap;
    width: 100%;
    height: 100vh;
    font-family: 'Roboto', sans-serif;
  }
  .quadrato {
    flex: 1 1 50%;
    display: flex;
    align-items: center;
    justify-content: center;
    font-size: 4rem;
    color: white;
    min-height: 50vh;
    box-sizing: border-box;
  }
  .a { background-color: #e74c3c; }
  .b { background-color: #3498db; }
  .c { background-color: #2ecc71; }
  .d { background-color: #f1c40f; }
"

		TestoHtml.Text = "<div class='quadrato-container'>
  <div class='quadrato a'>A</div>
  <div class='quadrato b'>B</div>
  <div class='quadrato c'>C</div>
  <div class='quadrato d'>D</div>
</div>
"
	End Sub

	''' <summary>
	''' Builds the full HTML page from the two editors. Fields whose Name holds a JSON dictionary
	''' have their text replaced by a serialised form of that dictionary. Every other field is
	''' emptied, so only real link fields leave text in the page.
	''' </summary>
	Private Function CreaHtml() As String
		' The one-byte array is only a placeholder; Save fills bin with the whole TestoHtml
		' document as RTF.
		Dim bin = New Byte(0) {}
		TestoHtml.Save(bin, BinaryStreamType.RichTextFormat)
		' The work is done on a copy in TextControl1 because the loop below overwrites field names
		' and texts. Working on TestoHtml directly would destroy the user's editable fields.
		TextControl1.Load(bin, BinaryStreamType.RichTextFormat)

		Dim f As TextField = Nothing
		For Cont = 0 To TextControl1.TextFields.Count - 1
			f = TextControl1.TextFields(Cont)
			Dim Dizionario As Dictionary(Of String, Object) = Nothing
			If Not IsNothing(f) Then
				' Only names containing a brace are treated as JSON. CreaCampoTesto always writes
				' such a name, while other fields keep names that would not parse.
				If f.Name.Contains("{") Then
					Dizionario = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(f.Name)
				End If
			End If
			If Not IsNothing(Dizionario) Then
				' Type -1 is what InserisciLinkCampo writes. It becomes a bare JSON object whose
				' quotes are written as the &quot; entity, so it can sit inside a double-quoted
				' HTML attribute without closing it.
				If Dizionario("type") = -1 Then	'campo immagine
					Dim cj = "{&quot;NC&quot;:&quot;" & Dizionario("NC") & "&quot;,&quot;NT&quot;:&quot;" & Dizionario("NT") & "&quot;,&quot;TC&quot;:&quot;" & Dizionario("TC") & "&quot;,&quot;gguid&quot;:&quot;" & Dizionario("gguid") & "&quot;}"
					f.Name = "" : f.Text = cj

				ElseIf Dizionario("type") = -2 Then 'Campo
					' Type -2 produces a complete attribute. For example, NC=photo, NT=items, TC="
					' 3", gguid=g1 becomes field
					' ="{&quot;NC&quot;:&quot;photo&quot;,...,&quot;gguid&quot;:&quot;g1&quot;}"
					' with real double quotes around the value.
					Dim cj = "field =""{&quot;NC&quot;:&quot;" & Dizionario("NC") & "&quot;,&quot;NT&quot;:&quot;" & Dizionario("NT") & "&quot;,&quot;TC&quot;:&quot;" & Dizionario("TC") & "&quot;,&quot;gguid&quot;:&quot;" & Dizionario("gguid") & "&quot;}" & Chr(34)
					f.Name = "" : f.Text = cj
				Else

					Dim cj = "nios://{"
					For Each k In Dizionario.Keys
						cj &= "&quot;" & k & "&quot;:"
						' Newtonsoft returns whole JSON numbers as Int64 and decimals as Double,
						' so numbers are written without quotes.
						If Dizionario(k).GetType().ToString = "System.Double" Or Dizionario(k).GetType().ToString = "System.Int64" Or Dizionario(k).GetType().ToString = "System.Int32" Then
							cj &= CType(Dizionario(k), String) & ","
						End If
						If Dizionario(k).GetType().ToString = "System.String" Then
							' Stored strings were HTML-encoded when the field was created, so a
							' quote in the user's text is already &quot;. Here it gains a
							' backslash. For example, say "hi" is stored as say &quot;hi&quot; and
							' written as say \&quot;hi\&quot;, which stays an escaped quote once
							' the entities are decoded.
							cj &= "&quot;" & Replace(CType(Dizionario(k), String), "&quot;", "\&quot;") & "&quot;,"
						End If
						' Nested objects, such as setparams, are deserialised as JObject. Each of
						' their properties is written with its value quoted as a string.
						If TypeOf Dizionario(k) Is JObject Then
							Dim oj = DirectCast(Dizionario(k), JObject)
							cj &= "{"
							For Each prop As JProperty In oj.Properties
								cj &= "&quot;" & prop.Name & "&quot;:&quot;" & prop.Value.ToString & "&quot;,"
							Next
							' Drops the comma left after the last nested property before the
							' closing brace is added.
							cj = Mid(cj, 1, Len(cj) - 1)
							cj &= "},"
						End If
					Next
					' Removes the trailing comma left by the last key, so the object ends cleanly
					' with }.
					If Mid(cj, Len(cj), 1) = "," Then cj = Mid(cj, 1, Len(cj) - 1)
					cj &= "}"
					f.Name = "" : f.Text = cj
				End If
			Else
				f.Name = "" : f.Text = ""
			End If
		Next

		' TextControl1.Text is the plain text of the copy, with the rewritten field texts already
		' in place. The style editor's text goes inside the style element unchanged.
		Dim s = "<!DOCTYPE html>" & vbCrLf & "<html lang='it'>" & vbCrLf & "<head>" & vbCrLf & "<style>" & vbCrLf & TestoStile.Text & vbCrLf & "</style>" & vbCrLf & "</head>" & vbCrLf & "<body>" & vbCrLf & TextControl1.Text & vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf
		Return s
	End Function

	Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick
		' Sends the freshly generated page to the web view and asks it to redisplay.
		CBoxWebView1.corpohtml = CreaHtml()
		CBoxWebView1.Aggiorna()
	End Sub

	Private Sub FWeb_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
		TableLayoutPanel1.RowStyles(1).Height = 0
	End Sub

	Private Sub BarButtonItem4_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem4.ItemClick
		InserisciLinkNota()
	End Sub
	''' <summary>
	''' Creates or edits a note field of type 1. Campo is the existing field when called from the
	''' right-click menu. Dizionario is that field's parsed JSON and is used only to fill the
	''' dialog.
	''' </summary>
	Public Sub InserisciLinkNota(Optional Dizionario As JObject = Nothing, Optional Campo As TextField = Nothing)
		Dim F As New FSceltaSuVGriglia
		F.Text = MMain.NT.TR("NOTE")
		AddHandler F.ControllaValori, AddressOf Controllacampilink
		listavalorilink.Clear() : listavalorilink.Add("ETICHETTA") : listavalorilink.Add("NOTA")


		F.AggiungiRiga(MMain.NT.TR("TEXT"), "ETICHETTA", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
		If Not IsNothing(Campo) Then
			' The field text was written as {{label}}, so stripping the braces gives back the
			' plain label. For example, {{Info}} becomes Info.
			Dim t = Campo.Text : t = Replace(t, "{", "") : t = Replace(t, "}", "")
			F.Valore("ETICHETTA") = t
		End If
		Dim riga = F.AggiungiRiga(MMain.NT.TR("NOTE"), "NOTA", FSceltaSuVGriglia.TipoRiga.Note, Nothing)
		F.AggiungiRiga(MMain.NT.TR("DISPLAYABLE"), "PERMESSI", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
		If Not IsNothing(Dizionario) Then
			If Dizionario.ContainsKey("note") Then
				F.Valore("NOTA") = Dizionario("note").ToString
			End If
			If Dizionario.ContainsKey("displayable") Then
				' The stored permission value is converted back into the text form that the user
				' categories row shows.
				F.Valore("PERMESSI") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Dizionario("displayable"))
			End If
		End If
		riga.Height = 100
		F.Height = 300
		F.ShowDialog()
		If F.ChiusoConX Then Exit Sub
		Dim etichetta = F.Valore("ETICHETTA")
		Dim nota = F.Valore("NOTA")
		' Controllacampilink already refuses empty required rows, but the values are checked again
		' after the dialog closes before anything is written.
		If etichetta = "" Or nota = "" Then Exit Sub
		Dim diztmp = New Dictionary(Of String, Object)
		diztmp.Add("type", 1)
		' The note is HTML-encoded before storage so that CreaHtml can embed it inside an
		' attribute-style string. CreaHtml relies on quotes arriving as &quot; here.
		diztmp.Add("note", System.Net.WebUtility.HtmlEncode(nota))
		diztmp.Add("icon", 0)
		' The displayable key is added only when categories were chosen. The selection text is
		' turned into the numeric bit-wise value that GeneraStringaCategorieUtenti reverses when
		' the field is edited later.
		If F.Valore("PERMESSI") <> "" Then diztmp.Add("displayable", MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, F.Valore("PERMESSI")))
		CreaCampoTesto(diztmp, etichetta, Campo)
	End Sub
	''' <summary>
	''' Same flow as InserisciLinkNota but writes type 3 with the address in linkweb. The row named
	''' NOTA is reused here to hold the link text.
	''' </summary>
	Private Sub InserisciLinkLink(Optional Dizionario As JObject = Nothing, Optional Campo As TextField = Nothing)
		Dim F As New FSceltaSuVGriglia
		AddHandler F.ControllaValori, AddressOf Controllacampilink
		listavalorilink.Clear() : listavalorilink.Add("ETICHETTA") : listavalorilink.Add("NOTA")
		F.Text = MMain.NT.TR("LINK")
		F.AggiungiRiga(MMain.NT.TR("TEXT"), "ETICHETTA", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
		If Not IsNothing(Campo) Then
			Dim t = Campo.Text : t = Replace(t, "{", "") : t = Replace(t, "}", "")
			F.Valore("ETICHETTA") = t
		End If
		Dim riga = F.AggiungiRiga(MMain.NT.TR("LINK"), "NOTA", FSceltaSuVGriglia.TipoRiga.Note, Nothing)
		F.AggiungiRiga(MMain.NT.TR("DISPLAYABLE"), "PERMESSI", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
		If Not IsNothing(Dizionario) Then
			If Dizionario.ContainsKey("linkweb") Then
				F.Valore("NOTA") = Dizionario("linkweb").ToString
			End If
			If Dizionario.ContainsKey("displayable") Then
				F.Valore("PERMESSI") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Dizionario("displayable"))
			End If
			' When the dictionary carries a title, it overrides the label taken from the field
			' text.
			If Dizionario.ContainsKey("title") Then
				F.Valore("ETICHETTA") = Dizionario("title").ToString
			End If
		End If
		riga.Height = 100
		F.Height = 300
		F.ShowDialog()
		If F.ChiusoConX Then Exit Sub
		Dim etichetta = F.Valore("ETICHETTA")
		Dim nota = F.Valore("NOTA")
		If etichetta = "" Or nota = "" Then Exit Sub
		Dim diztmp = New Dictionary(Of String, Object)
		diztmp.Add("type", 3)
		diztmp.Add("linkweb", System.Net.WebUtility.HtmlEncode(nota))
		diztmp.Add("icon", 0)
		If F.Valore("PERMESSI") <> "" Then diztmp.Add("displayable", MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, F.Valore("PERMESSI")))
		CreaCampoTesto(diztmp, etichetta, Campo)
	End Sub

	''' <summary>
	''' Creates or edits a record link of type 4. The user picks a table, then fills the read-only
	''' GGUID row through the button handled by BottoneTestoRecord.
	''' </summary>
	Private Sub InserisciLinkRecord(Optional Dizionario As JObject = Nothing, Optional Campo As TextField = Nothing)
		Dim F As New FSceltaSuVGriglia
		AddHandler F.ControllaValori, AddressOf Controllacampilink
		listavalorilink.Clear() : listavalorilink.Add("ETICHETTA") : listavalorilink.Add("TABELLA") : listavalorilink.Add("GGUID")
		F.Text = MMain.NT.TR("SELECTRECORD")
		AddHandler F.BottoneTesto, AddressOf BottoneTestoRecord
		F.AggiungiRiga(MMain.NT.TR("TEXT"), "ETICHETTA", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
		If Not IsNothing(Campo) Then
			Dim t = Campo.Text : t = Replace(t, "{", "") : t = Replace(t, "}", "")
			F.Valore("ETICHETTA") = t
		End If
		Dim r1 = F.AggiungiRiga(MMain.NT.TR("TABLE"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
		' The GGUID row is tied to the table row r1 and is read-only, so its value can come only
		' from the record chooser or from the stored dictionary.
		F.AggiungiRiga("GGUID", "GGUID", FSceltaSuVGriglia.TipoRiga.TestoBottone, r1).Properties.ReadOnly = True : F.AggiungiRiga(MMain.NT.TR("DISPLAYABLE"), "PERMESSI", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
		If Not IsNothing(Dizionario) Then
			If Dizionario.ContainsKey("gguidrecord") Then
				F.Valore("GGUID") = Dizionario("gguidrecord").ToString
			End If
			If Dizionario.ContainsKey("tablename") Then
				F.Valore("TABELLA") = Dizionario("tablename").ToString
			End If
			If Dizionario.ContainsKey("displayable") Then
				F.Valore("PERMESSI") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Dizionario("displayable"))
			End If
			If Dizionario.ContainsKey("title") Then
				F.Valore("ETICHETTA") = Dizionario("title").ToString
			End If
		End If
		F.Height = 300
		F.ShowDialog()
		If F.ChiusoConX Then Exit Sub
		Dim etichetta = F.Valore("ETICHETTA")
		Dim tabella = F.Valore("TABELLA")
		Dim gguidrecord = F.Valore("GGUID")
		If etichetta = "" Or tabella = "" Or gguidrecord = "" Then Exit Sub
		Dim diztmp = New Dictionary(Of String, Object)
		diztmp.Add("type", 4)
		diztmp.Add("gguidrecord", gguidrecord)
		' The label is stored HTML-encoded as descrecord, while the GUID is stored as chosen.
		diztmp.Add("descrecord", System.Net.WebUtility.HtmlEncode(etichetta))
		diztmp.Add("tablename", System.Net.WebUtility.HtmlEncode(tabella))

		If F.Valore("PERMESSI") <> "" Then diztmp.Add("displayable", MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, F.Valore("PERMESSI")))
		CreaCampoTesto(diztmp, etichetta, Campo)
	End Sub
	'permette la selezione di un record CTabella
	Private Sub BottoneTestoRecord(FormGriglia As FSceltaSuVGriglia)
		Dim ntabella = FormGriglia.Valore("TABELLA")
		If ntabella = "" Then Exit Sub
		Dim F = New FSceltaSuTabella
		' The grid columns are built for the chosen table first. If that fails, the error is shown
		' and the chooser never opens.
		If Not MMain.DB.GeneraGrigliaDati(MMain.NT.Sistema, ntabella, F.CTabella1.VistaGriglia, False, MMain.Errore) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore) : Exit Sub
		MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, ntabella)

		' Only rows matching these eli and arc conditions are offered, in IND order.
		Dim dt = MMain.NT.Sistema.Tabella("SELECT * FROM " & ntabella & " WHERE eli=0 AND arc<9000 ORDER BY IND")
		F.CTabella1.Griglia.DataSource = dt
		F.Text = MMain.NT.TR("SELECTRECORD")
		F.CTabella1.VisualizzaBottoni = False
		F.CTabella1.VisualizzaBottoniSettaggi = False
		F.CTabella1.VistaGriglia.OptionsView.ShowIndicator = False
		' Selection is restricted to a single row, so RigaSelezionata holds at most the one record
		' whose gguid is copied back.
		F.CTabella1.DisattivaSelezione = True
		F.CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = True
		F.SelezioneSingola = True
		F.Width = 800 : F.Height = 600
		F.ShowDialog()
		If Not F.ChiusoConX Then
			If Not IsNothing(F.RigaSelezionata) Then
				FormGriglia.Valore("GGUID") = F.RigaSelezionata("gguid")
			End If
		End If
	End Sub

	''' <summary>
	''' Creates or edits a script link of type 5. The dialog is kept in fv because the script
	''' chooser and the parameter editor handlers write back into it. Any exception inside the Try,
	''' including PARAM text that does not parse, ends the method without creating or changing a
	''' field.
	''' </summary>
	Private Sub InserisciLinkScript(Optional Dizionario As JObject = Nothing, Optional Campo As TextField = Nothing)
		Try
			fv = New FSceltaSuVGriglia
			AddHandler fv.ControllaValori, AddressOf Controllacampilink
			listavalorilink.Clear() : listavalorilink.Add("ETICHETTA") : listavalorilink.Add("GGUID")
			fv.Text = MMain.NT.TR("SCRIPT")
			AddHandler fv.BottoneTesto, AddressOf BottoneTestoScript
			AddHandler fv.BottoneTesto2, AddressOf BottoneTestoParametriScript
			fv.AggiungiRiga(MMain.NT.TR("TEXT"), "ETICHETTA", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
			If Not IsNothing(Campo) Then
				Dim t = Campo.Text : t = Replace(t, "{", "") : t = Replace(t, "}", "")
				fv.Valore("ETICHETTA") = t
			End If
			fv.AggiungiRiga("GGUID", "GGUID", FSceltaSuVGriglia.TipoRiga.TestoBottone, Nothing)
			fv.AggiungiRiga(MMain.NT.TR("PARAMETERS"), "PARAM", FSceltaSuVGriglia.TipoRiga.TestoBottone2, Nothing)
			fv.AggiungiRiga(MMain.NT.TR("DISPLAYABLE"), "PERMESSI", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
			If Not IsNothing(Dizionario) Then
				If Dizionario.ContainsKey("gguidscript") Then
					fv.Valore("GGUID") = Dizionario("gguidscript").ToString
				End If
				If Dizionario.ContainsKey("description") Then
					fv.Valore("ETICHETTA") = Dizionario("description").ToString
				End If
				If Dizionario.ContainsKey("displayable") Then
					fv.Valore("PERMESSI") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Dizionario("displayable"))
				End If
				If Dizionario.ContainsKey("setparams") Then
					' Stored parameters are shown as JSON text so that BottoneTestoParametriScript
					' can parse them again.
					Dim s = JsonConvert.SerializeObject(Dizionario("setparams"))
					fv.Valore("PARAM") = s
				End If
			End If
			fv.Height = 300
			fv.ShowDialog()
			If fv.ChiusoConX Then Exit Sub
			Dim etichetta = fv.Valore("ETICHETTA")
			Dim codice = fv.Valore("GGUID")
			If etichetta = "" Or codice = "" Then Exit Sub
			Dim diztmp = New Dictionary(Of String, Object)
			diztmp.Add("type", 5)
			diztmp.Add("gguidscript", codice)
			diztmp.Add("description", System.Net.WebUtility.HtmlEncode(etichetta))
			If fv.Valore("PARAM") <> "" Then
				' PARAM may carry &quot; entities instead of quotes, so they are restored before
				' parsing.
				Dim p = Replace(fv.Valore("PARAM"), "&quot;", Chr(34))
				' Parameters are stored as a nested dictionary, not as text, which is why CreaHtml
				' must handle nested objects.
				Dim d As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(p)
				diztmp.Add("setparams", d)
			End If
			If fv.Valore("PERMESSI") <> "" Then diztmp.Add("displayable", MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, fv.Valore("PERMESSI")))
			CreaCampoTesto(diztmp, etichetta, Campo)
		Catch xx As Exception

		End Try
	End Sub
	''' <summary>
	''' Lets the user edit the script parameters as a key and value table. It reads and writes fv's
	''' PARAM row, so it works only while InserisciLinkScript has the dialog open.
	''' </summary>
	Private Sub BottoneTestoParametriScript(FormGriglia As FSceltaSuVGriglia)
		Dim F = New FSceltaSuTabella
		Dim dttabella = New DataTable
		Dim dc As DataColumn
		dc = New DataColumn() : dc.Caption = "key" : dc.ColumnName = "key" : dc.DataType = System.Type.GetType("System.String") : dttabella.Columns.Add(dc)
		dc = New DataColumn() : dc.Caption = "value" : dc.ColumnName = "value" : dc.DataType = System.Type.GetType("System.String") : dttabella.Columns.Add(dc)

		' Both grid columns are added as editable text. If either cannot be created, the error is
		' shown and the editor does not open.
		If IsNothing(MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, F.CTabella1.VistaGriglia, F.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "key", MMain.NT.TR("KEY"), 100), True, MMain.Errore, False)) Then
			MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore) : Exit Sub
		End If
		If IsNothing(MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, F.CTabella1.VistaGriglia, F.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "value", MMain.NT.TR("VALUE"), 100), True, MMain.Errore, False)) Then
			MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
			Exit Sub
		End If
		If fv.Valore("PARAM") <> "" Then
			' The value is unescaped in two steps. For example, {&amp;quot;a&amp;quot;:1} becomes
			' {&quot;a&quot;:1} and then {"a":1}. If the text does not parse, the table starts
			' empty.
			Dim p = System.Net.WebUtility.HtmlDecode(Replace(fv.Valore("PARAM"), "&amp;quot;", "&quot;")) : p = Trim(p)
			Dim d As Newtonsoft.Json.Linq.JObject = Nothing
			Try
				d = JObject.Parse(p)
			Catch ex As Exception

			End Try
			If Not IsNothing(d) Then
				' Each top-level property of the parsed object becomes one row, with its value
				' shown as text.
				For Each el As Object In d
					Dim dr = dttabella.NewRow
					dr("key") = el.key
					dr("value") = el.Value.ToString
					dttabella.Rows.Add(dr)
				Next
			End If
		End If
		F.Text = MMain.NT.TR("PARAMETERS")
		F.CTabella1.TabellaDati = dttabella
		F.Width = 400 : F.Height = 400
		F.ShowDialog()
		If Not F.ChiusoConX Then
			Dim d As New Dictionary(Of String, Object)
			Dim dt = F.CTabella1.TabellaDati
			For Each dr As DataRow In dt.Rows
				' Rows deleted or detached during editing are skipped. Among duplicates, the first
				' row with a given key wins, and rows with an empty key are dropped. For example,
				' (a,1), (a,2) and ("",3) give {"a":"1"}.
				If dr.RowState <> DataRowState.Deleted And dr.RowState <> DataRowState.Detached Then
					If Not IsDBNull(dr("key")) AndAlso dr("key") <> "" AndAlso Not d.ContainsKey(dr("key")) Then d.Add(dr("key"), dr("value"))
				End If
			Next
			' An empty table clears PARAM, so InserisciLinkScript then stores no setparams at all.
			If d.Count > 0 Then
				Dim c = JsonConvert.SerializeObject(d)
				fv.Valore("PARAM") = c
			Else
				fv.Valore("PARAM") = ""
			End If


		End If
	End Sub
	''' <summary>
	''' Lists the scripts that match these type conditions and are not deleted, and writes the gguid
	''' of the chosen one into the GGUID row. Only the script name column is shown, while gguid
	''' stays hidden in the data.
	''' </summary>
	Private Sub BottoneTestoScript(FormGriglia As FSceltaSuVGriglia)
		Dim F = New FSceltaSuTabella
		Dim dttabella = New DataTable
		Dim dc As DataColumn
		dc = New DataColumn() : dc.Caption = "gguid" : dc.ColumnName = "gguid" : dc.DataType = System.Type.GetType("System.String") : dttabella.Columns.Add(dc)
		dc = New DataColumn() : dc.Caption = "scriptname" : dc.ColumnName = "scriptname" : dc.DataType = System.Type.GetType("System.String") : dttabella.Columns.Add(dc)
		If IsNothing(MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, F.CTabella1.VistaGriglia, F.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "scriptname", MMain.NT.TR("SCRIPTNAME"), 100), False, MMain.Errore, False)) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore) : Exit Sub
		Dim dts = MMain.NT.Sistema.Tabella("SELECT gguid,scriptname FROM so_scriptslua where (scripttype = 29 or scripttype = 49) and eli=0 order by scriptname")
		For Each dr As DataRow In dts.Rows
			Dim dr1 = dttabella.NewRow
			dr1("gguid") = dr("gguid")
			dr1("scriptname") = dr("scriptname")
			dttabella.Rows.Add(dr1)
		Next

		F.CTabella1.Griglia.DataSource = dttabella
		F.Text = MMain.NT.TR("SCRIPT")
		F.CTabella1.VisualizzaBottoni = False
		F.CTabella1.VisualizzaBottoniSettaggi = False
		F.CTabella1.VistaGriglia.OptionsView.ShowIndicator = False
		F.CTabella1.DisattivaSelezione = True
		F.CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = True
		F.SelezioneSingola = True
		F.Width = 400 : F.Height = 400
		F.ShowDialog()
		If Not F.ChiusoConX Then
			If Not IsNothing(F.RigaSelezionata) Then
				FormGriglia.Valore("GGUID") = F.RigaSelezionata("gguid")
			End If
		End If
	End Sub
	Private Sub InseriscilinkMenu(Optional Dizionario As JObject = Nothing, Optional Campo As TextField = Nothing)
		fv = New FSceltaSuVGriglia
		fv.Text = "Menu"
		AddHandler fv.ControllaValori, AddressOf Controllacampilink
		listavalorilink.Clear() : listavalorilink.Add("ETICHETTA") : listavalorilink.Add("VALORI")

		AddHandler fv.BottoneTesto, AddressOf BottoneTestoScript

		fv.AggiungiRiga(MMain.NT.TR("TEXT"), "ETICHETTA", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
		If Not IsNothing(Campo) Then
			Dim t = Campo.Text : t = Replace(t, "{", "") : t = Replace(t, "}", "")
			fv.Valore("ETICHETTA") = t
		End If
		Dim r As DevExpress.XtraVerticalGrid.Rows.EditorRow = fv.AggiungiRiga(MMain.NT.TR("IMPOST"), "IMPOSTA", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
		' The row's value is set to its own caption, so the hyperlink shows readable text.
		r.Properties.Value = MMain.NT.TR("IMPOST")
		Dim rih As New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
		' The text editor is hidden, so the row works only as a clickable link.
		rih.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
		AddHandler rih.Click, AddressOf PremoImpostaMenu
		r.Properties.RowEdit = rih

		fv.AggiungiRiga(MMain.NT.TR("DISPLAYABLE"), " PERMESSI", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
		Dim r1 = fv.AggiungiRiga(MMain.NT.TR("VALUES"), "VALORI", FSceltaSuVGriglia.TipoRiga.Note, Nothing) : r1.Height = 100 : fv.Valore("VALORI") = ""
		If Not IsNothing(Dizionario) Then
			If Dizionario.ContainsKey("menu") Then
				Dim em = JsonConvert.SerializeObject(Dizionario)
				em = "nios://" & Replace(em, Chr(34), "&quot;")
				fv.Valore("VALORI") = em
			End If
			If Dizionario.ContainsKey("displayable") Then
				fv.Valore("PERMESSI") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Dizionario("displayable"))
			End If
		End If
		fv.Height = 300
		fv.ShowDialog()
		If fv.ChiusoConX Then fv.Dispose() : fv = Nothing : Exit Sub
		Dim etichetta = fv.Valore("ETICHETTA")
		Dim codice = fv.Valore("VALORI")
		If etichetta = "" Or codice = "" Then Exit Sub
		fv.Dispose() : fv = Nothing
	End Sub
	''' <summary>
	''' Passes the current VALORI text to FPulsantiWidget for editing. The result is written back
	''' only when that form reports its parameters as correct.
	''' </summary>
	Private Sub PremoImpostaMenu(sender As Object, e As EventArgs)
		Dim hl = CType(sender, DevExpress.XtraEditors.HyperLinkEdit)


		Dim Nuova As New FPulsantiWidget
		Nuova.PerPulsanti = False
		Nuova.ParametriLink = fv.Valore("VALORI")

		Nuova.ShowDialog()
		If Nuova.ParametriPulsantiCorretti Then
			Dim dt = Nuova.CTabella1.TabellaDati
			For Each r As DataRow In dt.Rows
				Select Case r.RowState

				End Select
			Next
			fv.Valore("VALORI") = Nuova.ParametriLink
		End If

	End Sub
	''' <summary>
	''' Creates or edits a section link of type 6. The section name is typed by hand in NOME, and
	''' the label is stored HTML-encoded as description.
	''' </summary>
	Private Sub InserisciLinkSezione(Optional Dizionario As JObject = Nothing, Optional Campo As TextField = Nothing)
		Dim F As New FSceltaSuVGriglia
		F.Text = MMain.NT.TR("FORMS")
		AddHandler F.ControllaValori, AddressOf Controllacampilink
		listavalorilink.Clear() : listavalorilink.Add("ETICHETTA") : listavalorilink.Add("NOME")
		AddHandler F.BottoneTesto, AddressOf BottoneTestoRecord

		F.AggiungiRiga(MMain.NT.TR("TEXT"), "ETICHETTA", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
		If Not IsNothing(Campo) Then
			Dim t = Campo.Text : t = Replace(t, "{", "") : t = Replace(t, "}", "")
			F.Valore("ETICHETTA") = t
		End If
		F.AggiungiRiga(MMain.NT.TR("NAME"), "NOME", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
		F.AggiungiRiga(MMain.NT.TR("DISPLAYABLE"), "PERMESSI", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
		If Not IsNothing(Dizionario) Then
			If Dizionario.ContainsKey("section") Then
				F.Valore("NOME") = Dizionario("section").ToString
			End If
			If Dizionario.ContainsKey("description") Then
				F.Valore("ETICHETTA") = Dizionario("description").ToString
			End If
			If Dizionario.ContainsKey("displayable") Then
				F.Valore("PERMESSI") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Dizionario("displayable"))
			End If
		End If
		F.Height = 300
		F.ShowDialog()
		If F.ChiusoConX Then Exit Sub
		Dim etichetta = F.Valore("ETICHETTA")
		Dim codice = F.Valore("NOME")
		If etichetta = "" Or codice = "" Then Exit Sub
		Dim diztmp = New Dictionary(Of String, Object)
		diztmp.Add("type", 6)
		diztmp.Add("section", codice)
		diztmp.Add("description", System.Net.WebUtility.HtmlEncode(etichetta))
		If F.Valore("PERMESSI") <> "" Then diztmp.Add("displayable", MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, F.Valore("PERMESSI")))
		CreaCampoTesto(diztmp, etichetta, Campo)

	End Sub
	''' <summary>
	''' Creates or edits a data field of type -1. The user picks a table, a field of it and a record
	''' GGUID. The field's numeric type is looked up so that CreaHtml can write it as TC.
	''' </summary>
	Private Sub InserisciLinkCampo(Optional Dizionario As JObject = Nothing, Optional Campo As TextField = Nothing)
		Dim F As New FSceltaSuVGriglia
		F.Text = MMain.NT.TR("FIELD")
		AddHandler F.ControllaValori, AddressOf Controllacampilink
		listavalorilink.Clear() : listavalorilink.Add("ETICHETTA") : listavalorilink.Add("TABELLA") : listavalorilink.Add("CAMPO") : listavalorilink.Add("GGUID")
		AddHandler F.BottoneTesto, AddressOf BottoneTestoRecord
		F.AggiungiRiga(MMain.NT.TR("TEXT"), "ETICHETTA", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
		If Not IsNothing(Campo) Then
			Dim t = Campo.Text : t = Replace(t, "{", "") : t = Replace(t, "}", "")
			F.Valore("ETICHETTA") = t
		End If
		Dim r1 = F.AggiungiRiga(MMain.NT.TR("TABLE"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
		F.AggiungiRiga(MMain.NT.TR("FIELD"), "CAMPO", FSceltaSuVGriglia.TipoRiga.CampiTotali, r1)
		F.AggiungiRiga("GGUID", "GGUID", FSceltaSuVGriglia.TipoRiga.TestoBottone, r1).Properties.ReadOnly = True
		If Not IsNothing(Dizionario) Then
			' When editing, these reads expect the NT, NC and gguid keys that this method itself
			' writes.
			F.Valore("TABELLA") = Dizionario("NT").ToString
			F.Valore("CAMPO") = Dizionario("NC").ToString
			F.Valore("GGUID") = Dizionario("gguid").ToString
		End If
		F.ShowDialog()
		If F.ChiusoConX Then Exit Sub
		Dim etichetta = F.Valore("ETICHETTA")
		Dim tabella = F.Valore("TABELLA")
		' The chosen field value passes through NPAR before it is stored and looked up.
		Dim nomecampo = MMain.NT.NPAR(F.Valore("CAMPO"))
		Dim gguid = F.Valore("GGUID")
		If etichetta = "" Or tabella = "" Or nomecampo = "" Or gguid = "" Then Exit Sub
		Dim tipocampo = 0
		' Quotes in table and field names are doubled so the literal strings stay intact. When no
		' matching row exists, the type stays 0.
		Dim dtcampo = MMain.NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(tabella, "'", "''") & "' and fieldname='" & Replace(nomecampo, "'", "''") & "' and eli=0")
		If dtcampo.Rows.Count > 0 Then tipocampo = dtcampo.Rows(0)("fieldtype")

		Dim diztmp = New Dictionary(Of String, Object)
		diztmp.Add("type", -1)
		diztmp.Add("NC", nomecampo)
		diztmp.Add("NT", tabella)
		' Str puts a leading space before non-negative numbers, so a type of 5 is stored as the
		' text " 5".
		diztmp.Add("TC", Str(tipocampo))
		diztmp.Add("gguid", gguid)
		CreaCampoTesto(diztmp, etichetta, Campo)
	End Sub

	''' <summary>
	''' Same as InserisciLinkCampo but offers only image fields and writes type -2, which CreaHtml
	''' turns into a field attribute.
	''' </summary>
	Private Sub InserisciLinkCampoImmagine(Optional Dizionario As JObject = Nothing, Optional Campo As TextField = Nothing)
		Dim F As New FSceltaSuVGriglia
		F.Text = MMain.NT.TR("FIELD")
		AddHandler F.ControllaValori, AddressOf Controllacampilink
		listavalorilink.Clear() : listavalorilink.Add("ETICHETTA") : listavalorilink.Add("TABELLA") : listavalorilink.Add("CAMPO") : listavalorilink.Add("GGUID")
		AddHandler F.BottoneTesto, AddressOf BottoneTestoRecord
		F.AggiungiRiga(MMain.NT.TR("TEXT"), "ETICHETTA", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
		If Not IsNothing(Campo) Then
			Dim t = Campo.Text : t = Replace(t, "{", "") : t = Replace(t, "}", "")
			F.Valore("ETICHETTA") = t
		End If
		Dim r1 = F.AggiungiRiga(MMain.NT.TR("TABLE"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
		F.AggiungiRiga(MMain.NT.TR("FIELD"), "CAMPO", FSceltaSuVGriglia.TipoRiga.CampiImmagini, r1)
		F.AggiungiRiga("GGUID", "GGUID", FSceltaSuVGriglia.TipoRiga.TestoBottone, r1).Properties.ReadOnly = True
		If Not IsNothing(Dizionario) Then
			F.Valore("TABELLA") = Dizionario("NT").ToString
			F.Valore("CAMPO") = Dizionario("NC").ToString
			F.Valore("GGUID") = Dizionario("gguid").ToString
		End If
		F.ShowDialog()
		If F.ChiusoConX Then Exit Sub
		Dim etichetta = F.Valore("ETICHETTA")
		Dim tabella = F.Valore("TABELLA")
		Dim nomecampo = MMain.NT.NPAR(F.Valore("CAMPO"))
		Dim gguid = F.Valore("GGUID")
		If etichetta = "" Or tabella = "" Or nomecampo = "" Or gguid = "" Then Exit Sub
		Dim tipocampo = 0
		Dim dtcampo = MMain.NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(tabella, "'", "''") & "' and fieldname='" & Replace(nomecampo, "'", "''") & "' and eli=0")
		If dtcampo.Rows.Count > 0 Then tipocampo = dtcampo.Rows(0)("fieldtype")

		Dim diztmp = New Dictionary(Of String, Object)
		diztmp.Add("type", -2)
		diztmp.Add("NC", nomecampo)
		diztmp.Add("NT", tabella)
		diztmp.Add("TC", Str(tipocampo))
		diztmp.Add("gguid", gguid)
		CreaCampoTesto(diztmp, etichetta, Campo)
	End Sub

	''' <summary>
	''' Writes a link dictionary into a text field. The JSON in Name is what CreaHtml and the
	''' right-click menu read back, and the {{label}} text is what the user sees. A new field is
	''' added to TestoHtml, while an existing one is updated in place so it keeps its position.
	''' </summary>
	Private Sub CreaCampoTesto(Dizionario As Dictionary(Of String, Object), Titolo As String, Campo As TextField)
		If IsNothing(Campo) Then
			Dim tcx As TextField = New TextField
			' New fields are made read-only, so the user cannot damage the {{label}} text. They
			' can only be edited through the right-click menu.
			tcx.Text = "{{" & Titolo & "}}" : tcx.Name = JsonConvert.SerializeObject(Dizionario) : tcx.Editable = False : tcx.DoubledInputPosition = True : tcx.ShowActivated = True
			TestoHtml.TextFields.Add(tcx)
		Else
			Campo.Text = "{{" & Titolo & "}}" : Campo.Name = JsonConvert.SerializeObject(Dizionario)
		End If

	End Sub

	''' <summary>
	''' Handler for the dialog's ControllaValori event. It checks each row named in listavalorilink,
	''' stops at the first empty one and warns the user. It reports the result through
	''' ValoriControllati.
	''' </summary>
	Public Sub Controllacampilink(F As FSceltaSuVGriglia)
		Dim r As Boolean = True
		For Each s In listavalorilink
			If F.Valore(s) = "" Then r = False : Exit For
		Next
		If r = False Then
			MMain.NT.CBOX(MMain.NT.TR("NOVALUETOPROCEED"), FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Critico, "OK")
		End If
		F.ValoriControllati = r
	End Sub

	''' <summary>
	''' The built-in context menus of both editors are suppressed, so the custom popup built on
	''' MouseUp is the only one shown.
	''' </summary>
	Private Sub TestoHtml_TextContextMenuOpening(sender As Object, e As TextContextMenuEventArgs) Handles TestoHtml.TextContextMenuOpening
		e.Cancel = True
	End Sub

	Private Sub TestoStile_TextContextMenuOpening(sender As Object, e As TextContextMenuEventArgs) Handles TestoStile.TextContextMenuOpening
		e.Cancel = True
	End Sub

	''' <summary>
	''' Rebuilds the shared popup menu on each right click. The delete-all item is always present.
	''' The edit and delete field items appear only when a field sits at the current input position
	''' and its Name parses as JSON.
	''' </summary>
	Private Sub TestoHtml_MouseUp(sender As Object, e As MouseEventArgs) Handles TestoHtml.MouseUp
		If e.Button = Windows.Forms.MouseButtons.Right Then
			MMain.FM.ResettaPopMenu()
			Dim bitem = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("DELETE"), {"CANCELLATUTTO"}, My.Resources.cancel32, True)
			AddHandler bitem.ItemClick, AddressOf PremoBottonePOP
			Dim f As TextField = TestoHtml.TextFields.GetItem

			If Not IsNothing(f) Then
				Dim d = JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(f.Name)
				If Not IsNothing(d) Then
					' The tag carries the command, the field and its parsed dictionary, so
					' PremoBottonePOP can reopen the right editor without parsing the field again.
					Dim bitem1 = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("FIELDPFORMAT"), {"FORMATOCAMPO", f, d}, My.Resources.field_edit32, True)
					AddHandler bitem1.ItemClick, AddressOf PremoBottonePOP
					Dim bitem2 = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("FIELDPDELETE"), {"ELIMINACAMPO", f}, My.Resources.delete_registry32, True)
					AddHandler bitem2.ItemClick, AddressOf PremoBottonePOP
				End If
			End If

			If MMain.FM.BottoniMenuPop.Count > 0 Then
				MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
				MMain.FM.PM.ShowPopup(MousePosition)
			End If
		End If

	End Sub
	''' <summary>
	''' Dispatches a popup command by the first element of the item's tag. Any exception is shown to
	''' the user instead of escaping the menu.
	''' </summary>
	Public Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
		Try
			Dim tag1 = e.Item.Tag(0)
			If tag1 = "FORMATOCAMPO" Then
				Dim f As TextField = e.Item.Tag(1)
				Dim Dizionario As Newtonsoft.Json.Linq.JObject = e.Item.Tag(2)
				' Each type code opens the editor that wrote it. For example, type 4 reopens
				' InserisciLinkRecord with the field's stored gguidrecord, tablename and title.
				If CInt(Dizionario("type")) = 1 Then InserisciLinkNota(Dizionario, f)
				If CInt(Dizionario("type")) = 3 Then InserisciLinkLink(Dizionario, f)
				If CInt(Dizionario("type")) = 4 Then InserisciLinkRecord(Dizionario, f)
				If CInt(Dizionario("type")) = 5 Then InserisciLinkScript(Dizionario, f)
				If CInt(Dizionario("type")) = 6 Then InserisciLinkSezione(Dizionario, f)
				If CInt(Dizionario("type")) = -1 Then InserisciLinkCampo(Dizionario, f)
				If CInt(Dizionario("type")) = -2 Then InserisciLinkCampoImmagine(Dizionario, f)

			ElseIf tag1 = "CANCELLATUTTO" Then
				If MMain.NT.CBOX(MMain.NT.TR("ELIMINATES?"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Exit Sub	'chiede conferma
				' Runs only after the user confirms. It clears the whole HTML editor, including
				' every field.
				TestoHtml.ResetContents()
			ElseIf tag1 = "ELIMINACAMPO" Then
				' The field is taken again from the current input position rather than from the
				' tag.
				Dim f As TextField = TestoHtml.TextFields.GetItem
				Try
					If Not IsNothing(f) Then TestoHtml.TextFields.Remove(f)
				Catch ex As Exception
					MMain.FM.VisualizzaErrore(ex.Message)
				End Try
			End If
		Catch ex As Exception
			MMain.FM.VisualizzaErrore(ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Saves both editors to a JSON file with html and style keys. Each key holds the editor's RTF
	''' content as base64, so fields and their JSON names are kept exactly.
	''' </summary>
	Private Sub BarButtonItem2_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem2.ItemClick
		Dim sf As New System.Windows.Forms.SaveFileDialog
		sf.Filter = "Template web Zenrerex (*.webnios4)|*.webnios4"
		sf.Title = "Template web Zenrerex"
		sf.CheckPathExists = True
		Dim rs = sf.ShowDialog
		If sf.FileName = "" Or Not rs = Windows.Forms.DialogResult.OK Then Exit Sub
		Dim p = sf.FileName
		Dim dic As New Dictionary(Of String, Object)
		Dim bin = New Byte(0) {}
		TestoHtml.Save(bin, BinaryStreamType.RichTextFormat)
		Dim btoa_html = Convert.ToBase64String(bin)
		dic.Add("html", btoa_html)
		Dim bin1 = New Byte(0) {}
		TestoStile.Save(bin1, BinaryStreamType.RichTextFormat)
		Dim btoa_style = Convert.ToBase64String(bin1)
		dic.Add("style", btoa_style)

		' Parsing the serialised dictionary again lets it be written with indentation.
		Dim jsonObj = Newtonsoft.Json.Linq.JToken.Parse(JsonConvert.SerializeObject(dic))
		Dim cc = jsonObj.ToString(Formatting.Indented)
		System.IO.File.WriteAllText(p, cc)
	End Sub

	''' <summary>
	''' Loads a file written by the save button. Both keys must be present, and their base64 RTF
	''' replaces the contents of the two editors. Cancelling leaves FileName empty, so nothing is
	''' loaded.
	''' </summary>
	Private Sub BarButtonItem3_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem3.ItemClick
		Dim fo As New System.Windows.Forms.OpenFileDialog
		fo.Filter = "Template web Zenrerex (*.webnios4)|*.webnios4"
		fo.Title = "Template web Zenrerex"
		fo.FileName = ""
		Dim rs = fo.ShowDialog
		If fo.FileName <> "" Then
			Dim ds As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(IO.File.ReadAllText(fo.FileName))

			Dim DataIn = Convert.FromBase64String(ds("html").ToString())
			TestoHtml.Load(DataIn, BinaryStreamType.RichTextFormat)

			Dim DataIn1 = Convert.FromBase64String(ds("style").ToString())
			TestoStile.Load(DataIn1, BinaryStreamType.RichTextFormat)
		End If
	End Sub

	Private Sub BarButtonItem5_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem5.ItemClick
		InserisciLinkLink()
	End Sub

	Private Sub BarButtonItem6_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem6.ItemClick
		InserisciLinkRecord()
	End Sub

	Private Sub BarButtonItem7_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem7.ItemClick
		InserisciLinkScript()
	End Sub

	Private Sub BarButtonItem8_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem8.ItemClick
		InseriscilinkMenu()
	End Sub

	Private Sub BarButtonItem9_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem9.ItemClick
		InserisciLinkSezione()
	End Sub

	Private Sub BarButtonItem10_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem10.ItemClick
		InserisciLinkCampo()
	End Sub

	Private Sub BarButtonItem11_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem11.ItemClick
		InserisciLinkCampoImmagine()
	End Sub

	''' <summary>
	''' Shows the generated HTML source in a non-modal window with a fixed-width font. The web view
	''' is not refreshed.
	''' </summary>
	Private Sub BarButtonItem12_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem12.ItemClick
		Dim x = New DevExpress.XtraEditors.XtraForm With {.Text = "Info", .StartPosition = FormStartPosition.CenterScreen, .Width = 688, .Height = 451, .Icon = My.Resources.AppIcon}
		x.LookAndFeel.SkinName = "Sharp" : x.LookAndFeel.UseDefaultLookAndFeel = False
		Dim m As New DevExpress.XtraEditors.MemoEdit
		m.Font = New System.Drawing.Font("Courier New", 12)
		m.Dock = DockStyle.Fill
		m.Text = CreaHtml()
		x.Controls.Add(m)
		x.Show()
	End Sub

End Class
