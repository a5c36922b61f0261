Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports System.IO
Imports System.Runtime.InteropServices.ComTypes
Imports System.Text.RegularExpressions
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Alerter
Imports DevExpress.XtraBars.Docking2010.Customization
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraDiagram.Commands
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.TextEditController
Imports DevExpress.XtraGrid
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.API.Native
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraVerticalGrid.Rows
Imports FastColoredTextBoxNS
Imports Zenrerex.MMain
Imports Zenrerex.NEnum
Imports Newtonsoft.Json.Linq
Imports TX.TextControl
Imports TX.TextControl.TableStructures
Imports TXTextControl

Partial Friend Class FHtml
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ''' <summary>
    ''' Builds a web link of type 3. When Dizionario is not Nothing, it prefills the text, address
    ''' and displayable categories from the keys title, linkweb and displayable.
    ''' </summary>
    Private Sub InserisciLinkLink(Dizionario As JObject)
        Dim VH As New FSceltaSuVGriglia
        AddHandler VH.ControllaValori, AddressOf Controllacampilink
        ' listavalorilink is a form-level list shared by every link dialog, and Controllacampilink
        ' is hooked to this dialog's ControllaValori. The list is cleared first so that keys from
        ' an earlier dialog do not remain.
        listavalorilink.Clear()
        listavalorilink.Add("ETICHETTA")
        listavalorilink.Add("NOTA")
        VH.Text = MMain.NT.TR("LINK")
        VH.AggiungiRiga(MMain.NT.TR("TEXT"), "ETICHETTA", FSceltaSuVGriglia.TipoRiga.Testo)
        Dim RN = VH.AggiungiRiga(MMain.NT.TR("LINK"), "NOTA", FSceltaSuVGriglia.TipoRiga.Note)
        VH.AggiungiRiga(MMain.NT.TR("DISPLAYABLE"), "PERMESSI", FSceltaSuVGriglia.TipoRiga.CategorieUtenti)
        If Not IsNothing(Dizionario) Then
            If Dizionario.TryGetValue("linkweb", Nothing) Then
                VH.Valore("NOTA") = Dizionario("linkweb").ToString()
            End If
            If Dizionario.TryGetValue("displayable", Nothing) Then
                ' The stored bitwise displayable value is turned back into the category string
                ' used by the PERMESSI row. GeneraBitWiseCategorieUtenti does the reverse when the
                ' link is written.
                VH.Valore("PERMESSI") = DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Dizionario("displayable"))
            End If
            If Dizionario.TryGetValue("title", Nothing) Then
                VH.Valore("ETICHETTA") = Dizionario("title").ToString()
            End If
        End If
        ' RN is the multi-line address row, and it is made taller so that long addresses stay
        ' visible.
        RN.Height = 100
        VH.Height = 300
        VH.ShowDialog()
        ' ChiusoConX means the dialog was dismissed with the X button, so it is disposed and
        ' nothing is inserted.
        If VH.ChiusoConX Then
            VH.Dispose()
            Exit Sub
        End If
        ' Every value is read before the dialog is disposed, because Valore needs the dialog to
        ' still exist.
        Dim etichetta As String = VH.Valore("ETICHETTA")
        Dim link As String = VH.Valore("NOTA")
        ' Display closes the JSON object. With categories chosen, the bitwise displayable value is
        ' inserted before the brace, e.g. ...,&quot;icon&quot;:0, &quot;displayable&quot;:N}.
        Dim Display As String = "}"
        If VH.Valore("PERMESSI") <> "" Then
            Display = ", &quot;displayable&quot;:" & DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, VH.Valore("PERMESSI")) & "}"
        End If
        VH.Dispose()
        ' An empty label or an empty address cancels the insert. By this point the dialog has
        ' already been released.
        If etichetta = "" Or link = "" Then Exit Sub
        Dim documento = TextEdit1.Document
        Dim ps = documento.Range.Start
        ' InsertText puts the label at the caret and returns its range. Hyperlinks.Create turns
        ' exactly that range into the link, so the visible text is the label.
        Dim h1 As Hyperlink = documento.Hyperlinks.Create(documento.InsertText(documento.CaretPosition, etichetta))
        ' Encoding keeps characters such as & or " from breaking the &quot;-delimited JSON. For
        ' example, a&b is stored as a&amp;b, and HtmlDecode in the click handler restores a&b.
        Dim tx As String = System.Net.WebUtility.HtmlEncode(link)
        ' Type 3 is a web link. The payload is JSON with quotes written as &quot;, which the click
        ' handler decodes back before parsing.
        h1.NavigateUri = "nios://{&quot;type&quot;:3,&quot;linkweb&quot;:&quot;" & tx & "&quot;,&quot;icon&quot;:0" & Display
    End Sub

    Private Sub TextEdit1_HyperlinkClick(sender As Object, e As DevExpress.XtraRichEdit.HyperlinkClickEventArgs) Handles TextEdit1.HyperlinkClick
        If Mid(Trim(e.Hyperlink.NavigateUri), 1, 7) = "nios://" Then
            e.Handled = True
            Dim parametri As String = Trim(System.Net.WebUtility.HtmlDecode(Replace(Mid(Trim(e.Hyperlink.NavigateUri), 8), "&amp;quot;", "&quot;")))
            Dim Road As JObject = Nothing
            Try
                Road = JObject.Parse(parametri)
            Catch ex As Exception
                ' A malformed payload is only written to the console. Road stays Nothing, so no
                ' link action runs.
                Console.WriteLine("Errore parsing JSON: " & ex.Message)
            End Try
            If Not IsNothing(Road) Then MMain.FM.GestisciLinkNios(Road, False, False)
        End If
    End Sub


#Region "InserisciLink"


    Private Sub BarButtonItem5_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem5.ItemClick
        ' Opens the record link dialog empty, because Nothing means there is no existing link to
        ' prefill.
        InserisciLinkRecord(Nothing)
    End Sub

    ''' <summary>
    ''' Builds a record link of type 4 that points at one row of a database table, identified by
    ''' table name and gguid.
    ''' </summary>
    Private Sub InserisciLinkRecord(Dizionario As JObject)
        Dim VH As New FSceltaSuVGriglia
        AddHandler VH.ControllaValori, AddressOf Controllacampilink
        listavalorilink.Clear()
        listavalorilink.Add("ETICHETTA")
        listavalorilink.Add("TABELLA")
        listavalorilink.Add("GGUID")

        VH.Text = MMain.NT.TR("SELECTRECORD")
        ' The button on the GGUID row runs BottoneTestoRecord, which fills GGUID from a row
        ' picker.
        AddHandler VH.BottoneTesto, AddressOf BottoneTestoRecord
        VH.AggiungiRiga(MMain.NT.TR("TEXT"), "ETICHETTA", FSceltaSuVGriglia.TipoRiga.Testo)
        Dim ROW = VH.AggiungiRiga(MMain.NT.TR("TABLE"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle)
        Dim RIGA = VH.AggiungiRiga("GGUID", "GGUID", FSceltaSuVGriglia.TipoRiga.TestoBottone, ROW)
        ' GGUID is read-only, so its value can come only from the picker and not from typing.
        RIGA.Properties.ReadOnly = True
        VH.AggiungiRiga(MMain.NT.TR("DISPLAYABLE"), "PERMESSI", FSceltaSuVGriglia.TipoRiga.CategorieUtenti)
        VH.Height = 300
        VH.ShowDialog()
        If VH.ChiusoConX Then
            VH.Dispose()
            Exit Sub
        End If
        Dim etichetta As String = VH.Valore("ETICHETTA")
        Dim tabella As String = VH.Valore("TABELLA")
        Dim gguid As String = VH.Valore("GGUID")
        Dim Display As String = "}"
        If VH.Valore("PERMESSI") <> "" Then
            Display = ", &quot;displayable&quot;:" & DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, VH.Valore("PERMESSI")) & "}"
        End If
        VH.Dispose()
        ' All three values are required, and any empty one cancels the insertion.
        If etichetta = "" Or tabella = "" Or gguid = "" Then Exit Sub
        Dim documento = TextEdit1.Document
        Dim ps = documento.Range.Start
        Dim h1 As Hyperlink = documento.Hyperlinks.Create(documento.InsertText(documento.CaretPosition, etichetta))
        Dim tx As String = TestoJson(etichetta)
        h1.NavigateUri = "nios://{&quot;type&quot;:4,&quot;gguidrecord&quot;:&quot;" & gguid & "&quot;,&quot;descrecord&quot;:&quot;" & tx & "&quot;,&quot;tablename&quot;:&quot;" & tabella & "&quot;" & Display
    End Sub

    ''' <summary>
    ''' Opens a picker listing the rows of the table chosen in the TABELLA row. It writes the chosen
    ''' row's gguid back into FormGriglia's GGUID row.
    ''' </summary>
    Private Sub BottoneTestoRecord(ByVal FormGriglia As FSceltaSuVGriglia)
        Dim NometabellaDiV As String = FormGriglia.Valore("TABELLA")
        If NometabellaDiV = "" Then Exit Sub
        ' The table name is concatenated into the SELECT text below. Only names made of letters,
        ' digits and underscores go on; anything else silently does nothing.
        If Not Regex.IsMatch(NometabellaDiV, "^\w+$") Then Exit Sub
        Dim VH As New FSceltaSuTabella
        ' Sets up the picker grid for the table. On failure, the form field Errore carries the
        ' message that is shown.
        If Not DB.GeneraGrigliaDati(MMain.NT.Sistema, NometabellaDiV, VH.CTabella1.VistaGriglia, False, Errore) Then
            MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If
        DB.CreaCTabellaDB(MMain.NT.Sistema, NometabellaDiV)
        ' Lists only rows with eli=0 and arc below 9000, ordered by IND.
        Dim Tabe = MMain.NT.Sistema.Tabella("SELECT * FROM " & NometabellaDiV & " WHERE eli=0 AND arc<9000 ORDER BY IND")
        VH.CTabella1.Griglia.DataSource = Tabe
        VH.Text = MMain.NT.TR("SELECTRECORD")
        VH.CTabella1.VisualizzaBottoni = False
        VH.CTabella1.VisualizzaBottoniSettaggi = False
        VH.CTabella1.VistaGriglia.OptionsView.ShowIndicator = False
        VH.CTabella1.DisattivaSelezione = True
        VH.CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = True
        ' Single selection means RigaSelezionata refers to one row.
        VH.SelezioneSingola = True
        VH.Width = 800
        VH.Height = 600
        VH.ShowDialog()

        ' Closing with X, or confirming with no row selected, leaves GGUID unchanged.
        If VH.ChiusoConX Then Exit Sub
        If IsNothing(VH.RigaSelezionata) Then Exit Sub
        FormGriglia.Valore("GGUID") = VH.RigaSelezionata("gguid")

    End Sub


    Private Sub BarButtonItem6_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem6.ItemClick
        InserisciLinkScript(Nothing)
    End Sub

    ''' <summary>
    ''' Builds a script link of type 5. It uses the form field fv rather than a local so that
    ''' BottoneTestoParametriScript can read the PARAM row. fv is set to Nothing on each exit after
    ''' the dialog closes.
    ''' </summary>
    Private Sub InserisciLinkScript(Dizionario As JObject)
        fv = New FSceltaSuVGriglia
        AddHandler fv.ControllaValori, AddressOf Controllacampilink
        listavalorilink.Clear()
        listavalorilink.Add("ETICHETTA")
        listavalorilink.Add("GGUID")

        fv.Text = MMain.NT.TR("SCRIPT")
        AddHandler fv.BottoneTesto, AddressOf BottoneTestoScript
        ' BottoneTesto fills GGUID through the script picker, and BottoneTesto2 edits PARAM
        ' through the key/value editor.
        AddHandler fv.BottoneTesto2, AddressOf BottoneTestoParametriScript
        fv.AggiungiRiga(MMain.NT.TR("TEXT"), "ETICHETTA", FSceltaSuVGriglia.TipoRiga.Testo)
        fv.AggiungiRiga("GGUID", "GGUID", FSceltaSuVGriglia.TipoRiga.TestoBottone)
        fv.AggiungiRiga(MMain.NT.TR("PARAMETERS"), "PARAM", FSceltaSuVGriglia.TipoRiga.TestoBottone2)
        fv.AggiungiRiga(MMain.NT.TR("DISPLAYABLE"), "PERMESSI", FSceltaSuVGriglia.TipoRiga.CategorieUtenti)
        If Not IsNothing(Dizionario) Then
            If Dizionario.TryGetValue("gguidscript", Nothing) Then
                fv.Valore("GGUID") = Dizionario("gguidscript").ToString()
            End If
            If Dizionario.TryGetValue("description", Nothing) Then
                fv.Valore("ETICHETTA") = Dizionario("description").ToString()
            End If
            If Dizionario.TryGetValue("displayable", Nothing) Then
                fv.Valore("PERMESSI") = DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Dizionario("displayable"))
            End If
            If Dizionario.TryGetValue("setparams", Nothing) Then
                ' A stored setparams is shown as plain JSON, such as {"a":"1"}. The parsing step
                ' below accepts both this and the &quot; form written by the parameter editor,
                ' because both start their object at the first {.
                Dim syyzo As String = Newtonsoft.Json.JsonConvert.SerializeObject(Dizionario("setparams"))
                fv.Valore("PARAM") = syyzo
            End If
        End If
        fv.Height = 300
        fv.ShowDialog()
        If fv.ChiusoConX Then
            fv.Dispose()
            fv = Nothing
            Exit Sub
        End If
        Dim etichetta As String = fv.Valore("ETICHETTA")
        Dim gguid As String = fv.Valore("GGUID")
        Dim parametri As String = fv.Valore("PARAM")
        If parametri <> "" Then
            ' Keeps the text from the first { onward and decodes &quot;. So ",
            ' &quot;param&quot;:{&quot;a&quot;:&quot;1&quot;}" becomes {"a":"1"}.
            Dim sorgenteParametri As String = Trim(System.Net.WebUtility.HtmlDecode(Mid(parametri, InStr(parametri, "{"))))
            parametri = ", &quot;setparams&quot;:{"
            Dim kk As String
            Dim dictionaryPerJson = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(sorgenteParametri)

            ' Each value goes through CStr and is written as a quoted string, so parameters always
            ' come out as strings. For example, a=1 adds &quot;a&quot;:&quot;1&quot;, to the text.
            For Each kk In dictionaryPerJson.Keys
                parametri &= "&quot;" & kk & "&quot;:&quot;" & CStr(dictionaryPerJson(kk)) & "&quot;,"
            Next
            ' Drops the comma after the last pair and closes the object. With a=1 and b=2, the
            ' result is ",
            ' &quot;setparams&quot;:{&quot;a&quot;:&quot;1&quot;,&quot;b&quot;:&quot;2&quot;}".
            parametri = Mid(parametri, 1, Len(parametri) - 1)
            parametri &= "}"
        End If
        ' Display ends with the brace that closes the whole link object. When present, setparams
        ' and then displayable come before that brace.
        Dim Display As String = parametri & "}"
        If fv.Valore("PERMESSI") <> "" Then
            Display = (parametri & ", &quot;displayable&quot;:" & DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, fv.Valore("PERMESSI"))) & "}"
        End If
        fv.Dispose()
        fv = Nothing
        If etichetta = "" Or gguid = "" Then Exit Sub
        Dim documento = TextEdit1.Document
        Dim ps = documento.Range.Start
        Dim h1 As Hyperlink = documento.Hyperlinks.Create(documento.InsertText(documento.CaretPosition, etichetta))
        Dim tx As String = TestoJson(etichetta)
        h1.NavigateUri = "nios://{&quot;type&quot;:5,&quot;gguidscript&quot;:&quot;" & gguid & "&quot;, &quot;description&quot;: &quot;" & tx & "&quot;" & Display
    End Sub

    ''' <summary>
    ''' Edits the script parameters as a two-column key/value table, prefilled from fv's PARAM row.
    ''' The edited parameters are written back to that row in the ",
    ''' &amp;quot;param&amp;quot;:{...}" form.
    ''' </summary>
    Private Sub BottoneTestoParametriScript(ByVal FormGriglia As FSceltaSuVGriglia)
        Dim vh As New FSceltaSuTabella
        Dim Tabela As New DataTable
        Dim Colonna As New DataColumn
        Colonna.Caption = "key"
        Colonna.ColumnName = "key"
        Colonna.DataType = Type.GetType("System.String")
        Tabela.Columns.Add(Colonna)
        Colonna = New DataColumn
        Colonna.Caption = "value"
        Colonna.ColumnName = "value"
        Colonna.DataType = Type.GetType("System.String")
        Tabela.Columns.Add(Colonna)

        Dim c As New CDati.CCampo(CDati.TipoCampo.Testo, "key", MMain.NT.TR("KEY"), 100)
        ' The grid columns must be added before the dialog opens. If either column fails, the
        ' error is shown and the editor does not open.
        If IsNothing(DB.AggiungiColonnaGriglia(MMain.NT.Sistema, vh.CTabella1.VistaGriglia, vh.CTabella1, c, True, Errore, False)) Then
            MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If
        c = New CDati.CCampo(CDati.TipoCampo.Testo, "value", MMain.NT.TR("VALUE"), 100)
        If IsNothing(DB.AggiungiColonnaGriglia(MMain.NT.Sistema, vh.CTabella1.VistaGriglia, vh.CTabella1, c, True, Errore, False)) Then
            MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If
        If fv.Valore("PARAM") <> "" Then

            ' PARAM normally has the form written below, e.g. ",
            ' &quot;param&quot;:{&quot;a&quot;:&quot;1&quot;}". Keeping text from the first "{"
            ' leaves the object part, which is then decoded to
            ' {"a":"1"}.
            Dim parametri As String = fv.Valore("PARAM")
            parametri = Trim(System.Net.WebUtility.HtmlDecode(Replace(Mid(parametri, InStr(parametri, "{")), "&amp;quot;", "&quot;")))
            Dim Road As JObject = Nothing
            Try
                Road = JObject.Parse(parametri)
            Catch ex As Exception
            End Try
            If Not IsNothing(Road) Then
                ' Each property of the object becomes one row. Value.ToString gives the value's
                ' JSON text, so the string "1" appears as 1 without quotes.
                For Each dj As Object In Road
                    Dim r As DataRow = Tabela.NewRow
                    r("key") = dj.key
                    r("value") = dj.Value.ToString
                    Tabela.Rows.Add(r)
                Next
            End If
        End If
        vh.Text = MMain.NT.TR("PARAMETERS")
        vh.CTabella1.TabellaDati = Tabela
        vh.Width = 400
        vh.Height = 400
        vh.ShowDialog()
        If vh.ChiusoConX Then Exit Sub
        Dim parametris As New Dictionary(Of String, Object)
        Tabela = vh.CTabella1.TabellaDati
        For Each r As DataRow In Tabela.Rows
            ' Rows deleted in the grid are skipped, because Rows still holds them until changes
            ' are accepted.
            If r.RowState <> DataRowState.Deleted And r.RowState <> DataRowState.Detached Then
                ' Empty or missing keys are dropped, and only the first row of a repeated key is
                ' kept. For example, rows a=1, a=2 and b=3 give {"a":"1","b":"3"}.
                If Not IsDBNull(r("key")) AndAlso r("key") <> "" AndAlso Not parametris.ContainsKey(r("key")) Then
                    parametris.Add(r("key"), r("value"))
                End If
            End If
        Next
        If parametris.Count > 0 Then
            Dim p As String = Newtonsoft.Json.JsonConvert.SerializeObject(parametris)
            ' Quotes become &quot; so the text can sit inside the link address.
            ' InserisciLinkScript decodes it again.
            p = Replace(p, """", "&quot;")
            fv.Valore("PARAM") = ", &quot;param&quot;:" & p
        Else
            ' If no row is usable, PARAM is cleared and the link gets no setparams.
            fv.Valore("PARAM") = ""
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick a script and writes its gguid into FormGriglia's GGUID row.
    ''' </summary>
    Private Sub BottoneTestoScript(ByVal FormGriglia As FSceltaSuVGriglia)

        Dim VH As New FSceltaSuTabella
        Dim Tabela As New DataTable
        Dim Colonna As New DataColumn
        Colonna.Caption = "gguid"
        Colonna.ColumnName = "gguid"
        Colonna.DataType = Type.GetType("System.String")
        Tabela.Columns.Add(Colonna)
        Colonna = New DataColumn
        Colonna.Caption = "scriptname"
        Colonna.ColumnName = "scriptname"
        Colonna.DataType = Type.GetType("System.String")
        Tabela.Columns.Add(Colonna)

        ' Only scriptname is added as a visible column. gguid stays in the data table and is read
        ' from the selected row.
        Dim c As New CDati.CCampo(CDati.TipoCampo.Testo, "scriptname", MMain.NT.TR("SCRIPTNAME"), 100)
        If IsNothing(DB.AggiungiColonnaGriglia(MMain.NT.Sistema, VH.CTabella1.VistaGriglia, VH.CTabella1, c, False, Errore, False)) Then
            MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If

        ' Lists scripts with scripttype 29 or 49 and eli=0, sorted by name, and copies them into
        ' the two-column table.
        Dim Tabe = MMain.NT.Sistema.Tabella("SELECT gguid,scriptname FROM so_scriptslua where (scripttype = 29 or scripttype = 49) and eli=0 order by scriptname")
        For Each re As DataRow In Tabe.Rows
            Dim r As DataRow = Tabela.NewRow
            r("gguid") = re("gguid")
            r("scriptname") = re("scriptname")
            Tabela.Rows.Add(r)
        Next
        VH.CTabella1.Griglia.DataSource = Tabela
        VH.Text = MMain.NT.TR("SCRIPT")
        VH.CTabella1.VisualizzaBottoni = False
        VH.CTabella1.VisualizzaBottoniSettaggi = False
        VH.CTabella1.VistaGriglia.OptionsView.ShowIndicator = False
        VH.CTabella1.DisattivaSelezione = True
        VH.CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = True
        VH.SelezioneSingola = True
        VH.Width = 400
        VH.Height = 400
        VH.ShowDialog()

        ' Closing with X, or confirming with no selection, leaves GGUID untouched.
        If VH.ChiusoConX Then Exit Sub
        If IsNothing(VH.RigaSelezionata) Then Exit Sub
        FormGriglia.Valore("GGUID") = VH.RigaSelezionata("gguid")
    End Sub

    Private Sub BarButtonItem7_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem7.ItemClick
        InseriscilinkMenu(Nothing)
    End Sub

    Private Sub InseriscilinkMenu(Dizionario As JObject)
        fv = New FSceltaSuVGriglia
        fv.Text = "Menu"
        AddHandler fv.ControllaValori, AddressOf Controllacampilink
        listavalorilink.Clear()
        listavalorilink.Add("ETICHETTA")
        listavalorilink.Add("VALORI")
        AddHandler fv.BottoneTesto, AddressOf BottoneTestoScript
        fv.AggiungiRiga(MMain.NT.TR("TEXT"), "ETICHETTA", FSceltaSuVGriglia.TipoRiga.Testo)
        Dim riga As EditorRow = fv.AggiungiRiga(MMain.NT.TR("IMPOST"), "IMPOSTA", FSceltaSuVGriglia.TipoRiga.Testo)
        riga.Properties.Value = MMain.NT.TR("IMPOST")
        ' The IMPOSTA row shows its caption as a clickable hyperlink with the text editor hidden.
        ' Clicking it runs PremoImpostaMenu.
        Dim RX As New RepositoryItemHyperLinkEdit
        RX.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        AddHandler RX.Click, AddressOf PremoImpostaMenu
        riga.Properties.RowEdit = RX
        fv.AggiungiRiga(MMain.NT.TR("DISPLAYABLE"), "PERMESSI", FSceltaSuVGriglia.TipoRiga.CategorieUtenti)
        Dim riga1 As EditorRow = fv.AggiungiRiga(MMain.NT.TR("VALUES"), "VALORI", FSceltaSuVGriglia.TipoRiga.Note)
        riga1.Height = 100

        fv.Valore("VALORI") = ""
        If Not IsNothing(Dizionario) Then
            If Dizionario.TryGetValue("menu", Nothing) Then
                Dim DATIJSON As String = Newtonsoft.Json.JsonConvert.SerializeObject(Dizionario)
                DATIJSON = "nios://" & Replace(DATIJSON, """", "&quot;")
                fv.Valore("VALORI") = DATIJSON
            End If

            If Dizionario.TryGetValue("displayable", Nothing) Then
                fv.Valore("PERMESSI") = DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Dizionario("displayable"))
            End If

        End If

        fv.Height = 300
        fv.ShowDialog()
        If fv.ChiusoConX Then
            fv.Dispose()
            fv = Nothing
            Exit Sub
        End If
        Dim etichetta As String = fv.Valore("ETICHETTA")
        Dim Risultati As String = fv.Valore("VALORI")
        Dim Permessi As String = fv.Valore("PERMESSI")

        fv.Dispose()
        fv = Nothing
        ' Both a label and a menu address are required before anything is inserted.
        If etichetta = "" Or Risultati = "" Then Exit Sub
        ' With categories chosen, the bitwise displayable value is inserted before the closing brace.
        If Permessi <> "" Then Risultati = Mid(Risultati, 1, Len(Risultati) - 1) & ", &quot;displayable&quot;:" & DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, Permessi) & "}"
        Dim documento = TextEdit1.Document
        Dim ps = documento.Range.Start
        Dim h1 As Hyperlink = documento.Hyperlinks.Create(documento.InsertText(documento.CaretPosition, etichetta))
        Dim tx As String = System.Net.WebUtility.HtmlEncode(etichetta)
        h1.NavigateUri = Risultati

    End Sub

    ''' <summary>
    ''' Opens FPulsantiWidget with the current VALORI in link mode, because PerPulsanti is False.
    ''' </summary>
    Private Sub PremoImpostaMenu(sender As Object, e As EventArgs)
        Dim RX As HyperLinkEdit = sender
        Dim VH As New FPulsantiWidget()
        VH.PerPulsanti = False
        VH.ParametriLink = fv.Valore("VALORI")
        VH.ShowDialog()
        ' VALORI is replaced only when ParametriPulsantiCorretti is True, so a cancelled edit
        ' keeps the previous address.
        If VH.ParametriPulsantiCorretti Then
            Dim Tabela As DataTable = VH.CTabella1.TabellaDati
            For Each R As DataRow In Tabela.Rows
                Select Case R.RowState
                Case DataRowState.Unchanged
                End Select
            Next
            fv.Valore("VALORI") = VH.ParametriLink
        End If

    End Sub

#End Region

End Class
