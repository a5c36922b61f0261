Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net
Imports System.IO
Imports System.Text
Imports MoonSharp.Interpreter
Partial Class CLUA
Partial Friend Class HttpRequest
	''' <summary>
	''' Returns a Dictionary(Of String, Object) when parse is True and a String otherwise. In parse
	''' mode an error result has result "KO", with error and code set to 900 when an error body
	''' exists but yields no server dictionary, 901 when a WebException has no response, and 902 for
	''' any other exception.
	''' </summary>
	Public Function sendpost(url As String, json As Dictionary(Of String, Object), parse As Boolean) As Object
		Try
			FM.Cursor = Cursors.WaitCursor
			messageerror = ""
			Dim rp As HttpWebResponse
			Dim wb As HttpWebRequest = NT.CreaConnessioneHTTP(url)
			wb.ContentType = _contenttype
			wb.Method = "POST"
			' Each entry of testa is used as a pair, with index 0 as the header name and index 1
			' as its value; an empty accept leaves Accept unset.
			For Each el In testa
				wb.Headers.Add(el(0), el(1))
			Next
			If accept <> "" Then
				wb.Accept = accept
			End If
			' sistemadizionario rewrites the caller's dictionary in place, turning Lua tables,
			' JSON tokens and dates into lists, dictionaries and numbers that JsonConvert can
			' serialize.
			Dim jsonstring As String = JsonConvert.SerializeObject(CType(sistemadizionario(json), Dictionary(Of String, Object)))
			Dim ssdata As [Byte]() = Encoding.UTF8.GetBytes(jsonstring)
			' ContentLength is the UTF-8 byte count, not the character count, and must be set
			' before the request stream is opened.
			wb.ContentLength = ssdata.Length
			Dim Stream As Stream = wb.GetRequestStream
			Stream.Write(ssdata, 0, ssdata.Length)
			Stream.Close()
			' GetResponse throws a WebException for error status codes, so those replies go to the
			' handler below with their body.
			rp = wb.GetResponse()
			Dim receiveStream As Stream = rp.GetResponseStream()
			Dim reader1 As New StreamReader(receiveStream, Encoding.UTF8)
			If parse = True Then
				Dim content As String = reader1.ReadToEnd()
				reader1.Close()
				rp.Close()
				reader1.Dispose()
				rp.Dispose()
				reader1 = Nothing
				rp = Nothing
				' Only a JSON object body deserializes here. Nested objects and arrays arrive as
				' JObject and JArray and are converted on return; any other body throws and ends
				' with code 902.
				Dim rispostad As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(content)
				If Not IsNothing(LUA.GestoreOutput.Testo) Then
					Dim jo As JToken = JToken.Parse(content)
					CType(LUA.GestoreOutput.Testo, DevExpress.XtraEditors.TextEdit).Text = CType(LUA.GestoreOutput.Testo, DevExpress.XtraEditors.TextEdit).Text & vbCrLf & jo.ToString(Formatting.Indented)
				End If
				FM.Cursor = Cursors.Default
				Return CType(sistemadizionario(rispostad), Dictionary(Of String, Object))
			Else
				Dim risposta As String = reader1.ReadToEnd()
				If Not IsNothing(LUA.GestoreOutput.Testo) Then
					CType(LUA.GestoreOutput.Testo, DevExpress.XtraEditors.TextEdit).Text = CType(LUA.GestoreOutput.Testo, DevExpress.XtraEditors.TextEdit).Text & vbCrLf & risposta
				End If

				reader1.Close()
				rp.Close()
				reader1.Dispose()
				rp.Dispose()
				reader1 = Nothing
				rp = Nothing
				FM.Cursor = Cursors.Default
				Return risposta
			End If
		Catch ex As WebException
			Dim ris As String
			If Not IsNothing(ex.Response) Then
				Using rdErr As New StreamReader(ex.Response.GetResponseStream(), Encoding.Default)
					ris = rdErr.ReadToEnd()
				End Using
				ex.Response.Close()
				If parse = True Then
					Try
						messageerror = ex.Message
						' If the server's error body is a JSON object, it becomes the result, so
						' scripts see the server's own fields. Text that is not JSON makes a parse
						' throw, and the inner handler returns a 900 result holding the raw body.
						Dim risposta As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(ris)
						' DeserializeObject yields Nothing for an empty or "null" body, so the raw
						' text is wrapped in a 900 result instead.
						If IsNothing(risposta) Then
							risposta = New Dictionary(Of String, Object)
							risposta.Add("result", "KO")
							risposta.Add("error", 900)
							risposta.Add("code", 900)
							risposta.Add("message", ris)
							If Not IsNothing(LUA.GestoreOutput.Testo) Then
								Dim jo1 As JToken = JToken.Parse(ris)
								CType(LUA.GestoreOutput.Testo, DevExpress.XtraEditors.TextEdit).Text = CType(LUA.GestoreOutput.Testo, DevExpress.XtraEditors.TextEdit).Text & vbCrLf & jo1.ToString(Formatting.Indented)
							End If

							FM.Cursor = Cursors.Default
							Return CType(sistemadizionario(risposta), Dictionary(Of String, Object))
						Else
							If Not IsNothing(LUA.GestoreOutput.Testo) Then
								Dim jo1 As JToken = JToken.Parse(ris)
								CType(LUA.GestoreOutput.Testo, DevExpress.XtraEditors.TextEdit).Text = CType(LUA.GestoreOutput.Testo, DevExpress.XtraEditors.TextEdit).Text & vbCrLf & jo1.ToString(Formatting.Indented)
							End If
							FM.Cursor = Cursors.Default
							Return CType(sistemadizionario(risposta), Dictionary(Of String, Object))
						End If
					Catch ex2 As Exception
						' The parse error overwrites messageerror, and that text, not the body,
						' goes to the output box.
						messageerror = ex2.Message
						Dim risposta As Dictionary(Of String, Object)
						risposta = New Dictionary(Of String, Object)
						risposta.Add("result", "KO")
						risposta.Add("error", 900)
						risposta.Add("code", 900)
						risposta.Add("message", ris)
						If Not IsNothing(LUA.GestoreOutput.Testo) Then
							CType(LUA.GestoreOutput.Testo, DevExpress.XtraEditors.TextEdit).Text = CType(LUA.GestoreOutput.Testo, DevExpress.XtraEditors.TextEdit).Text & vbCrLf & messageerror
						End If
						FM.Cursor = Cursors.Default
						Return CType(sistemadizionario(risposta), Dictionary(Of String, Object))
					End Try
				Else
					FM.Cursor = Cursors.Default
					Return ris
				End If
			Else
				' With no response, for example when no connection could be made, there is no
				' body, so only the exception message is reported.
				If parse = True Then
					messageerror = ex.Message
					Dim risposta As Dictionary(Of String, Object)
					risposta = New Dictionary(Of String, Object)
					risposta.Add("result", "KO")
					risposta.Add("error", 901)
					risposta.Add("code", 901)
					risposta.Add("message", ex.Message)
					FM.Cursor = Cursors.Default
					Return CType(sistemadizionario(risposta), Dictionary(Of String, Object))
				Else
					messageerror = ex.Message
					FM.Cursor = Cursors.Default
					Return ex.Message
				End If
			End If
		Catch ex As Exception
			If parse = True Then
				messageerror = ex.Message
				Dim risposta As Dictionary(Of String, Object)
				risposta = New Dictionary(Of String, Object)
				risposta.Add("result", "KO")
				risposta.Add("error", 902)
				risposta.Add("code", 902)
				risposta.Add("message", ex.Message)
				FM.Cursor = Cursors.Default
				Return CType(sistemadizionario(risposta), Dictionary(Of String, Object))
			Else
				messageerror = ex.Message
				FM.Cursor = Cursors.Default
				Return ex.Message
			End If
		End Try
	End Function
	''' <summary>
	''' Recursively converts a value so it holds only plain values, lists and Dictionary(Of String,
	''' Object). A dictionary argument is changed in place and also returned, and types not matched
	''' below pass through unchanged.
	''' </summary>
	Private Function sistemadizionario(Dizionario As Object) As Object
		If TypeOf Dizionario Is Dictionary(Of String, Object) Then
			' Keys are copied first because values are replaced inside the loop.
			Dim listkey As List(Of String) = New List(Of String)(CType(Dizionario, Dictionary(Of String, Object)).Keys)
			'Se è un dizionario lo analizzo
			For Each key In listkey
				' The checks run one after another on the current value, so a replacement made by
				' one check is what the next check tests.
				If TypeOf Dizionario(key) Is Newtonsoft.Json.Linq.JObject Then
					Dizionario(key) = sistemadizionario(CType(CType(Dizionario(key), Object), Newtonsoft.Json.Linq.JObject).ToObject(Of Dictionary(Of String, Object)))
				End If
				If TypeOf Dizionario(key) Is Newtonsoft.Json.Linq.JArray Then
					Dim list As List(Of Object) = New List(Of Object)
					For Each item In CType(CType(Dizionario(key), Object), Newtonsoft.Json.Linq.JArray)
						' Scalars are unwrapped to their raw value. Other items go through the
						' recursive call, which converts JObject items.
						If TypeOf item Is Newtonsoft.Json.Linq.JValue Then
							list.Add(CType(item, Newtonsoft.Json.Linq.JValue).Value)
						Else
							list.Add(sistemadizionario(item))
						End If
					Next
					Dizionario(key) = list
				End If


				If TypeOf Dizionario(key) Is Date Then
					Dim ris4 As Date = CDate(CType(Dizionario(key), Object))
					' DateDiff counts whole seconds, so 1/1/1970 00:01:30 gives 90 and earlier
					' dates give negative numbers.
					Dizionario(key) = DateDiff(DateInterval.Second, #1/1/1970#, ris4)
				End If


				If TypeOf Dizionario(key) Is MoonSharp.Interpreter.Table Then
					Dim newdic As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
					Dim listisdictionary As Boolean = False
					Dim tabella As MoonSharp.Interpreter.Table = CType(CType(Dizionario(key), Object), MoonSharp.Interpreter.Table)
					' Keys and values are paired by position a1. If any key is a string, the table
					' becomes a dictionary, otherwise a list of its values. For example, {10, 20}
					' gives the list 10, 20, while {10, x = 20} gives a dictionary with keys 1 and
					' x.
					For a1 = 0 To tabella.Values.Count - 1
						If tabella.Keys(a1).Type = DataType.String Then
							listisdictionary = True
						End If
						Dim el As DynValue = tabella.Values(a1)
						If el.Type = DataType.Table Then
							' Double-quote characters are removed from each key's text form.
							newdic.Add(Replace(tabella.Keys(a1).ToString, Chr(34), ""), sistemadizionario(el))
						ElseIf el.Type = DataType.Number Then
							newdic.Add(Replace(tabella.Keys(a1).ToString, Chr(34), ""), el.Number)
						ElseIf el.Type = DataType.Boolean Then
							newdic.Add(Replace(tabella.Keys(a1).ToString, Chr(34), ""), el.Boolean)
						Else
							newdic.Add(Replace(tabella.Keys(a1).ToString, Chr(34), ""), el.String)
						End If
					Next
					If listisdictionary = True Then
						'Se non è un array allora è un dictionary
						Dizionario(key) = newdic
					Else
						'Se è un array allora è una lista
						Dim listaggiunte As List(Of Object) = New List(Of Object)
						For Each item In newdic.Values
							listaggiunte.Add(item)
						Next
						Dizionario(key) = listaggiunte
					End If

				End If
			Next
		ElseIf TypeOf Dizionario Is Newtonsoft.Json.Linq.JObject Then

			Dizionario = sistemadizionario(CType(Dizionario, Newtonsoft.Json.Linq.JObject).ToObject(Of Dictionary(Of String, Object)))

			sistemadizionario(Dizionario)
		ElseIf TypeOf Dizionario Is MoonSharp.Interpreter.DynValue Then
			' A DynValue is always turned into a dictionary, even for an array-like table, unlike
			' the Table case above.
			Dim dic4 As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
			Dim el2 As DynValue = CType(Dizionario, MoonSharp.Interpreter.DynValue)
			For a1 = 0 To el2.Table.Values.Count - 1
				Dim el3 As DynValue = el2.Table.Values(a1)
				If el3.Type = DataType.Table Then
					dic4.Add(Replace(el2.Table.Keys(a1).ToString, Chr(34), ""), sistemadizionario(el3))
				ElseIf el3.Type = DataType.Number Then
					dic4.Add(Replace(el2.Table.Keys(a1).ToString, Chr(34), ""), el3.Number)
				ElseIf el3.Type = DataType.Boolean Then
					dic4.Add(Replace(el2.Table.Keys(a1).ToString, Chr(34), ""), el3.Boolean)
				Else
					dic4.Add(Replace(el2.Table.Keys(a1).ToString, Chr(34), ""), el3.String)
				End If
			Next
			Dizionario = dic4
		End If
		Return Dizionario
	End Function
End Class
''' <summary>
''' Exposed to MoonSharp scripts; RigaStile and RigaDati must be assigned before any member is used.
''' </summary>
<MoonSharpUserData>
Friend Class ViewRow
	Public RigaStile As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs = Nothing
	Public RigaDati As System.Data.DataRow = Nothing
	Public Function getcellvalue(fieldname As String) As Object
		' DateTime cells return seconds since 1/1/1970 and a null date returns Nothing. Other
		' columns return the stored value, which may be DBNull.
		If RigaDati.Table.Columns(fieldname).DataType = System.Type.GetType("System.DateTime") Then
			If Not IsDBNull(RigaDati(fieldname)) Then
				Dim dataora As Date = CDate(RigaDati(fieldname))
				Return DateDiff(DateInterval.Second, #1/1/1970#, dataora)
			Else
				Return Nothing
			End If
		Else
			Return RigaDati(fieldname)
		End If
	End Function
	Public ReadOnly Property fieldnamecell As String
		Get
			Return RigaStile.Column.FieldName
		End Get
	End Property
	Public Property backgroundcell As Integer
		Get
			Return NT.COLORE(RigaStile.Appearance.BackColor)
		End Get
		Set(value As Integer)
			RigaStile.Appearance.BackColor = NT.COLORE(value)
		End Set
	End Property
	Public Property foregroundcell As Integer
		Get
			Return NT.COLORE(RigaStile.Appearance.ForeColor)
		End Get
		Set(value As Integer)
			RigaStile.Appearance.ForeColor = NT.COLORE(value)
		End Set
	End Property
End Class
End Class
