Imports System.IO
Imports System.Net
Imports DevExpress.Office.Model
Imports DevExpress.Office.Services
Imports DevExpress.Office.Utils
Imports DevExpress.Utils.Frames
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.API.Native
Imports Newtonsoft.Json.Linq

Partial Class FHtml
  Inherits DevExpress.XtraBars.Ribbon.RibbonForm

  Private Sub BarButtonItem8_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem8.ItemClick
    Dim TestoInput As String = NT.CINPUT("Insert link Zenrerex", "")
    If TestoInput <> "" Then
      TestoInput = Trim(TestoInput)
      If Mid(TestoInput, 1, 1) = "{" Then
        ' The stored code keeps its quotes as &quot; entities, and a pasted copy may be encoded
        ' twice (&amp;quot;). Collapsing one level first lets HtmlDecode give back plain quotes,
        ' so JObject.Parse sees valid JSON.
        Dim jsonString As String = Trim(WebUtility.HtmlDecode(Replace(TestoInput, "&amp;quot;", "&quot;")))
        Dim jsonObject As JObject = Nothing
        Try
          jsonObject = JObject.Parse(jsonString)
        Catch ex As Exception
        End Try

        If Not IsNothing(jsonObject) Then
          ' The object is accepted only when all four keys NC, NT, TC and gguid exist. Their
          ' values are not checked here, but InserisciLinkCampo reads NT, NC and gguid from it.
          Dim Passato As Boolean = True
          If Not jsonObject.TryGetValue("NC", Nothing) Then
            Passato = False
          End If
          If Not jsonObject.TryGetValue("NT", Nothing) Then
            Passato = False
          End If
          If Not jsonObject.TryGetValue("TC", Nothing) Then
            Passato = False
          End If
          If Not jsonObject.TryGetValue("gguid", Nothing) Then
            Passato = False
          End If
          If Not Passato Then
            FM.VisualizzaErrore("Link incorrect")
          Else
            InserisciLinkCampo(jsonObject)
          End If
        Else
          FM.VisualizzaErrore("Link incorrect")
        End If

      ElseIf Mid(TestoInput, 1, 11) = "<img field=" Then
        Dim String1 As String = Mid(Trim(TestoInput), 12)
        ' For input <img field="{...}"/>, Mid from 12 leaves "{...}"/>, and this line drops the
        ' first character and the last three, leaving {...}. Math.Max keeps the length from going
        ' negative on very short input, because Mid rejects a negative length. Such input then
        ' fails to parse.
        String1 = Mid(String1, 2, Math.Max(Len(String1) - 4, 0))
        String1 = Replace(String1, "&amp;quot;", "&quot;")
        Dim jsonString As String = Trim(WebUtility.HtmlDecode(String1))
        Dim jsonObject As JObject = Nothing
        Try
          jsonObject = JObject.Parse(jsonString)
        Catch ex As Exception
          Console.WriteLine("Errore parsing JSON: " & ex.Message)
        End Try
        If IsNothing(jsonObject) Then
          FM.VisualizzaErrore("Link incorrect")
        Else
          If Not IsNothing(jsonObject) Then
            Dim Passato As Boolean = True
            If Not jsonObject.TryGetValue("NC", Nothing) Then
              Passato = False
            End If
            If Not jsonObject.TryGetValue("NT", Nothing) Then
              Passato = False
            End If
            If Not jsonObject.TryGetValue("TC", Nothing) Then
              Passato = False
            End If
            If Not jsonObject.TryGetValue("gguid", Nothing) Then
              Passato = False
            End If
            If Not Passato Then
              FM.VisualizzaErrore("Link incorrect")
            Else
              ' The image routine receives the object that was unwrapped from the img attribute.
              InserisciLinkCampoImmagine(jsonObject)
            End If
          Else
            FM.VisualizzaErrore("Link incorrect")
          End If
        End If

      ElseIf Mid(TestoInput, 1, 7) = "nios://" Then

        Dim jsonString As String = Trim(WebUtility.HtmlDecode(Replace(Mid(Trim(TestoInput), 8), "&amp;quot;", "&quot;")))
        Dim jsonObject As JObject = Nothing
        Try
          jsonObject = JObject.Parse(jsonString)
        Catch ex As Exception
          Console.WriteLine("Errore parsing JSON: " & ex.Message)
        End Try
        If IsNothing(jsonObject) Then
          FM.VisualizzaErrore("Link incorrect")
        Else

          If Not jsonObject.TryGetValue("type", Nothing) Then
            FM.VisualizzaErrore("Link incorrect")
          Else
            ' TipoLink stays 0 when type cannot be converted to an integer, so "type":"x" reaches
            ' the error branch instead of throwing. For example, "type":6 goes to
            ' InserisciLinkSezione.
            Dim TipoLink As Integer = 0
            Try
              TipoLink = CInt(jsonObject("type"))
            Catch ex As Exception
            End Try
            If TipoLink = 0 Then
              FM.VisualizzaErrore("Link incorrect")
            ElseIf CInt(jsonObject("type")) = 1 Then
              InserisciLinkNota(jsonObject)
            ElseIf CInt(jsonObject("type")) = 2 Then
              InseriscilinkMenu(jsonObject)
            ElseIf CInt(jsonObject("type")) = 3 Then
              InserisciLinkLink(jsonObject)
            ElseIf CInt(jsonObject("type")) = 4 Then
              InserisciLinkRecord(jsonObject)
            ElseIf CInt(jsonObject("type")) = 5 Then
              InserisciLinkScript(jsonObject)
            ElseIf CInt(jsonObject("type")) = 6 Then
              InserisciLinkSezione(jsonObject)
            Else
              FM.VisualizzaErrore("Link incorrect")
            End If
          End If
        End If
      Else
        FM.VisualizzaErrore("Link incorrect")
      End If


    End If

  End Sub

  Private Sub BarButtonItem9_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem9.ItemClick
    InserisciLinkSezione()
  End Sub

  Private Sub InserisciLinkSezione(Optional Dizionario As JObject = Nothing)

    Dim Sc As New FSceltaSuVGriglia
    Sc.Text = NT.TR("FORMS")
    AddHandler Sc.ControllaValori, AddressOf Controllacampilink

    ' Only the label and the name are required here. PERMESSI may stay empty.
    listavalorilink.Clear()
    listavalorilink.Add("ETICHETTA")
    listavalorilink.Add("NOME")

    AddHandler Sc.BottoneTesto, AddressOf BottoneTestoRecord
    Sc.AggiungiRiga(NT.TR("TEXT"), "ETICHETTA", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
    Sc.AggiungiRiga(NT.TR("NAME"), "NOME", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
    Sc.AggiungiRiga(NT.TR("DISPLAYABLE"), "PERMESSI", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
    If Not IsNothing(Dizionario) Then
      If Dizionario.TryGetValue("section", Nothing) Then Sc.Valore("NOME") = Dizionario("section").ToString
      If Dizionario.TryGetValue("description", Nothing) Then Sc.Valore("ETICHETTA") = Dizionario("description").ToString
      If Dizionario.TryGetValue("displayable", Nothing) Then Sc.Valore("PERMESSI") = DB.GeneraStringaCategorieUtenti(NT.Sistema, Dizionario("displayable"))
    End If

    Sc.Height = 300
    Sc.ShowDialog()
    ' When ChiusoConX is set, nothing is inserted and the dialog is only disposed.
    If Not Sc.ChiusoConX Then
      Dim EtichettaCampo As String = Sc.Valore("ETICHETTA")
      Dim NomeSezione As String = Sc.Valore("NOME")
      ' Permessi always carries the closing brace, so the object is closed whether or not
      ' displayable is appended.
      Dim Permessi As String = "}"
      If Sc.Valore("PERMESSI") <> "" Then Permessi = ", &quot;displayable&quot;:" & DB.GeneraBitWiseCategorieUtenti(NT.Sistema, Sc.Valore("PERMESSI")) & "}"
      If EtichettaCampo = "" Or NomeSezione = "" Then
      Else
        Dim Doc As API.Native.Document = TextEdit1.Document
        Dim currentPosition As Integer = Doc.Range.Start
        ' InsertText returns the range of the inserted label, and that range becomes the visible
        ' text of the hyperlink.
        Dim Hyp As Hyperlink = Doc.Hyperlinks.Create(Doc.InsertText(Doc.CaretPosition, EtichettaCampo))

        ' The description is JSON-escaped and then HTML-encoded so quotes or ampersands in the label
        ' cannot break the &quot;-delimited JSON.
        Dim EtichettaCampoGrezzo As String = TestoJson(EtichettaCampo)

        Hyp.NavigateUri = "nios://{&quot;type&quot;:6,&quot;section&quot;:&quot;" & TestoJson(NomeSezione) & "&quot;," &
                          "&quot;description&quot;:&quot;" & EtichettaCampoGrezzo & "&quot;" & Permessi

      End If

    End If
    Sc.Dispose()
  End Sub

  ''' <summary>
  ''' JsonConvert.ToString returns a quoted JSON literal. Stripping its first and last characters
  ''' keeps only the escaped body, which is then HTML-encoded. For example, A "b" becomes "A \"b\"",
  ''' then A \"b\", then A \&amp;quot;b\&amp;quot;. After HtmlDecode on paste, this parses back to A
  ''' "b".
  ''' </summary>
  Private Function TestoJson(Testo As String) As String
    Dim Quotato As String = Newtonsoft.Json.JsonConvert.ToString(Testo)
    Return WebUtility.HtmlEncode(Mid(Quotato, 2, Len(Quotato) - 2))
  End Function

  Private Sub BarButtonItem10_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem10.ItemClick
    InserisciLinkCampo()
  End Sub

  ''' <summary>
  ''' Shows the field-link dialog (label, table, field, GGUID) and inserts the label as a hyperlink
  ''' whose URI is the bare NC/NT/TC/gguid object that the "{" branch of BarButtonItem8 accepts.
  ''' </summary>
  Private Sub InserisciLinkCampo(Optional Dizionario As JObject = Nothing)

    Dim Sc As New FSceltaSuVGriglia
    Sc.Text = NT.TR("FIELD")
    AddHandler Sc.ControllaValori, AddressOf Controllacampilink

    listavalorilink.Clear()
    listavalorilink.Add("ETICHETTA")
    listavalorilink.Add("TABELLA")
    listavalorilink.Add("CAMPO")
    listavalorilink.Add("GGUID")

    AddHandler Sc.BottoneTesto, AddressOf BottoneTestoRecord
    Sc.AggiungiRiga(NT.TR("TEXT"), "ETICHETTA", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
    Dim r1 As DevExpress.XtraVerticalGrid.Rows.EditorRow = Sc.AggiungiRiga(NT.TR("TABLE"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
    Sc.AggiungiRiga(NT.TR("FIELD"), "CAMPO", FSceltaSuVGriglia.TipoRiga.CampiTotali, r1)
    Dim rs1 = Sc.AggiungiRiga("GGUID", "GGUID", FSceltaSuVGriglia.TipoRiga.TestoBottone, r1)
    ' GGUID cannot be typed in. It gets its value from a pasted link or from what
    ' BottoneTestoRecord sets through the BottoneTesto event.
    rs1.Properties.ReadOnly = True
    ' TC is not read from the pasted object because it is looked up again below. The label is not
    ' prefilled because this JSON has no description.
    If Not IsNothing(Dizionario) Then
      Sc.Valore("TABELLA") = Dizionario("NT").ToString
      Sc.Valore("CAMPO") = Dizionario("NC").ToString
      Sc.Valore("GGUID") = Dizionario("gguid").ToString
    End If

    Sc.ShowDialog()
    If Not Sc.ChiusoConX Then
      Dim EtichettaCampo As String = Sc.Valore("ETICHETTA")
      Dim NomeTabella As String = Sc.Valore("TABELLA")
      Dim NomeCampo As String = NT.NPAR(Sc.Valore("CAMPO"))
      Dim gguid As String = Sc.Valore("GGUID")
      If EtichettaCampo = "" Or NomeTabella = "" Or NomeCampo = "" Or gguid = "" Then
      Else

        ' tc stays 0 when no so_fields row with eli=0 matches. Apostrophes are doubled so that
        ' names stay inside their SQL string literals.
        Dim tc = 0
        Dim dt As DataTable
        dt = NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(NomeTabella, "'", "''") & "' and fieldname='" & Replace(NomeCampo, "'", "''") & "' and eli=0")
        If dt.Rows.Count > 0 Then
          tc = dt.Rows(0).Item("fieldtype")
        End If

        Dim Doc As API.Native.Document = TextEdit1.Document
        Dim currentPosition As Integer = Doc.Range.Start
        Dim Hyp As Hyperlink = Doc.Hyperlinks.Create(Doc.InsertText(Doc.CaretPosition, EtichettaCampo))

        Dim EtichettaCampoGrezzo As String = WebUtility.HtmlEncode(EtichettaCampo)

        ' For field name, table clients and field type 3, this gives
        ' {&quot;NC&quot;:&quot;name&quot;,&quot;NT&quot;:&quot;clients&quot;,&quot;TC&quot;:&quot;3&quot;,...}.
        ' TC is written as a quoted string.
        Hyp.NavigateUri = "{&quot;NC&quot;:&quot;" & NomeCampo & "&quot;" &
                        ",&quot;NT&quot;:&quot;" & NomeTabella & "&quot;" &
                        ",&quot;TC&quot;:&quot;" & tc & "&quot;" &
                        ",&quot;gguid&quot;:&quot;" & gguid & "&quot;" & "}"

      End If

    End If
    Sc.Dispose()

  End Sub


  Private Sub BarButtonItem11_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem11.ItemClick
    InserisciLinkCampoImmagine()
  End Sub

  ''' <summary>
  ''' Same flow as InserisciLinkCampo, except that the field row offers CampiImmagini and the URI is
  ''' wrapped as an img field attribute.
  ''' </summary>
  Private Sub InserisciLinkCampoImmagine(Optional Dizionario As JObject = Nothing)

    Dim Sc As New FSceltaSuVGriglia
    Sc.Text = NT.TR("FIELD")
    AddHandler Sc.ControllaValori, AddressOf Controllacampilink

    listavalorilink.Clear()
    listavalorilink.Add("ETICHETTA")
    listavalorilink.Add("TABELLA")
    listavalorilink.Add("CAMPO")
    listavalorilink.Add("GGUID")

    AddHandler Sc.BottoneTesto, AddressOf BottoneTestoRecord
    Sc.AggiungiRiga(NT.TR("TEXT"), "ETICHETTA", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
    Dim r1 As DevExpress.XtraVerticalGrid.Rows.EditorRow = Sc.AggiungiRiga(NT.TR("TABLE"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
    Sc.AggiungiRiga(NT.TR("FIELD"), "CAMPO", FSceltaSuVGriglia.TipoRiga.CampiImmagini, r1)
    Dim rs1 = Sc.AggiungiRiga("GGUID", "GGUID", FSceltaSuVGriglia.TipoRiga.TestoBottone, r1)
    rs1.Properties.ReadOnly = True
    If Not IsNothing(Dizionario) Then
      Sc.Valore("TABELLA") = Dizionario("NT").ToString
      Sc.Valore("CAMPO") = Dizionario("NC").ToString
      Sc.Valore("GGUID") = Dizionario("gguid").ToString
    End If

    Sc.ShowDialog()
    If Not Sc.ChiusoConX Then
      Dim EtichettaCampo As String = Sc.Valore("ETICHETTA")
      Dim NomeTabella As String = Sc.Valore("TABELLA")
      Dim NomeCampo As String = NT.NPAR(Sc.Valore("CAMPO"))
      Dim gguid As String = Sc.Valore("GGUID")
      If EtichettaCampo = "" Or NomeTabella = "" Or NomeCampo = "" Or gguid = "" Then
      Else

        Dim tc = 0
        Dim dt As DataTable
        dt = NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(NomeTabella, "'", "''") & "' and fieldname='" & Replace(NomeCampo, "'", "''") & "' and eli=0")
        If dt.Rows.Count > 0 Then
          tc = dt.Rows(0).Item("fieldtype")
        End If

        Dim Doc As API.Native.Document = TextEdit1.Document
        Dim currentPosition As Integer = Doc.Range.Start
        Dim Hyp As Hyperlink = Doc.Hyperlinks.Create(Doc.InsertText(Doc.CaretPosition, EtichettaCampo))

        Dim EtichettaCampoGrezzo As String = WebUtility.HtmlEncode(EtichettaCampo)

        ' The wrapper is exactly the 11-character prefix and the 3-character suffix "/> that
        ' BarButtonItem8 removes, so a copied link parses back to the same object.
        Hyp.NavigateUri = "<img field=""" & "{&quot;NC&quot;:&quot;" & NomeCampo & "&quot;" &
                        ",&quot;NT&quot;:&quot;" & NomeTabella & "&quot;" &
                        ",&quot;TC&quot;:&quot;" & tc & "&quot;" &
                        ",&quot;gguid&quot;:&quot;" & gguid & "&quot;" & "}" & """" & "/>"

      End If

    End If
    Sc.Dispose()

  End Sub

  ''' <summary>
  ''' Runs when the dialog raises ControllaValori. It passes only if every key currently in
  ''' listavalorilink has a non-empty value, so it depends on the calling routine having filled that
  ''' list first.
  ''' </summary>
  Sub Controllacampilink(F As FSceltaSuVGriglia)
    Dim ValoriControllati As Boolean = True
    ' The loop stops at the first empty value, so the message appears once no matter how many
    ' values are missing.
    For Each PFC In listavalorilink
      If F.Valore(PFC) = "" Then
        ValoriControllati = False
        Exit For
      End If
    Next
    If Not ValoriControllati Then
      NT.CBOX(NT.TR("NOVALUETOPROCEED"), FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Critico, "OK")
    End If
    ' The result is written back in both cases, and the dialog reads ValoriControllati to decide
    ' whether it may close.
    F.ValoriControllati = ValoriControllati
  End Sub


  ''' <summary>
  ''' Supplies URIs during HTML generation through IUriProvider: stylesheets get an empty URI, and
  ''' each image keeps the Uri it already has instead of getting a generated one.
  ''' </summary>
  Public Class CustomUriProvider
    Implements IUriProvider

    Public Sub New()
    End Sub

    Public Function CreateCssUri(ByVal rootUri As String, ByVal styleText As String, ByVal relativeUri As String) As String Implements IUriProvider.CreateCssUri
      ' Returning an empty string gives the stylesheet no URI of its own.
      Return String.Empty
    End Function

    Public Function CreateImageUri(ByVal rootUri As String, ByVal image As OfficeImage, ByVal relativeUri As String) As String Implements IUriProvider.CreateImageUri
      ' The image's existing Uri is returned unchanged, so image sources stay as they were in the
      ' document.
      Return image.Uri
    End Function
  End Class

End Class
