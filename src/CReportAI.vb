' Turns a typed question into an AI-generated query and shows the returned records in a DevExpress
' grid. Settaggi receives the JSON settings (model, key, database description, saved column
' layout) and builds the AI client, while Impostazioni edits the same keys in a dialog. Pressing
' Enter calls InviaRichiesta, which builds a DataTable from the JSON records, binds it, hides
' technical columns and reapplies the saved column order and widths. Moving or resizing a column
' calls SalvaColonne, which writes the layout back to the so_reports row keyed by GGUID.
' BloccaRiordinoColonne stops that save while InviaRichiesta rebuilds the grid.
Imports DevExpress.Spreadsheet
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports DevExpress.Data
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports MoonSharp.Interpreter
Imports MoonSharp.Interpreter.Tree.Expressions
Imports TXTextControl
Imports System.Drawing.Text
Imports DevExpress.XtraReports.UI

Friend Class CReportAI
        Inherits UserControl
        Implements IReport

        ''' <summary>
        ''' AI client. The Settaggi setter creates it only when the model equals
        ''' MMain.ModelloAI_LANVEBEX, and while it is Nothing InviaRichiesta refuses to send.
        ''' </summary>
        Private CAI As IAIZenrerex = Nothing
        ''' <summary>
        ''' Key of the so_reports row that SalvaColonne updates in its WHERE clause.
        ''' </summary>
        Public GGUID As String = ""

        ''' <summary>
        ''' True while InviaRichiesta clears and rebuilds the columns, so the position and width
        ''' events this fires do not save a half-built layout.
        ''' </summary>
        Private BloccaRiordinoColonne As Boolean = False
        ''' <summary>
        ''' Set only in the constructor, from the system's list of AI users.
        ''' </summary>
        Private UtenteAbilitato As Boolean = False

        Private _ElencoReport As CElencoReport = Nothing
        Private _Settaggi As JObject


        ''' <summary>
        ''' Field names that are always hidden in the result grid. Hidden prefixes are checked
        ''' separately in InviaRichiesta.
        ''' </summary>
        Private colonnenascoste As New List(Of String)
        Private ModelloAI As String = ""
        Private ChiaveAI As String = ""
        ''' <summary>
        ''' After the Settaggi setter runs, this holds the result of MMain.DB.IstruzioniAI, not the
        ''' raw stored text.
        ''' </summary>
        Private DescrizioneDB As String = ""

        Public Property ElencoReport() As CElencoReport Implements IReport.ElencoReport
            Get
                Return _ElencoReport
            End Get
            Set(value As CElencoReport)
                _ElencoReport = value
            End Set
        End Property

        Public Sub New()

            ' This call is required by the designer.
            InitializeComponent()
            Me.BackColor = MMain.NT.ColoreSfondo
            ' Add any initialization after the InitializeComponent() call.
            colonnenascoste.Add("gguid")
            colonnenascoste.Add("arc")
            colonnenascoste.Add("dsc")
            colonnenascoste.Add("dsp")
            colonnenascoste.Add("dsq1")
            colonnenascoste.Add("dsq2")
            colonnenascoste.Add("eli")
            colonnenascoste.Add("exp")
            colonnenascoste.Add("gguidp")
            colonnenascoste.Add("ind")
            colonnenascoste.Add("tap")
            colonnenascoste.Add("tid")
            colonnenascoste.Add("tidc")
            colonnenascoste.Add("ut")
            colonnenascoste.Add("uta")
            colonnenascoste.Add("utc")

            ' An empty user list leaves nobody enabled. The hidden-column list is filled first, so
            ' it is ready either way.
            If MMain.NT.Sistema.UtentiAI = "" Then
                UtenteAbilitato = False
                Return
            End If
            ' Entries are comma separated, trimmed, resolved with RecuperaUsername and compared
            ' with NomeUtente. For "a, b" the names "a" and "b" are checked, and the first match
            ' enables the user.
            Dim utentiabilitati() As String = Split(MMain.NT.Sistema.UtentiAI, ",")
            For Each utabilitato As String In utentiabilitati
                If MMain.NT.Sistema.RecuperaUsername(Trim(utabilitato)) = MMain.NT.Sistema.NomeUtente Then
                    UtenteAbilitato = True
                    Exit For
                End If
            Next
        End Sub

        Public Property Settaggi As JObject Implements IReport.Settaggi
            Get
                Return _Settaggi
            End Get
            Set(value As JObject)
                ' A Nothing value is ignored and leaves the previous settings in place.
                If Not IsNothing(value) Then
                    _Settaggi = value
                    ' TryGetValue is used only as a presence test. A missing key keeps the field's
                    ' earlier value.
                    If _Settaggi.TryGetValue("MODELAI", Nothing) Then
                        ModelloAI = _Settaggi("MODELAI").ToString
                    End If
                    If _Settaggi.TryGetValue("KEYAI", Nothing) Then
                        ChiaveAI = _Settaggi("KEYAI").ToString
                    End If
                    If _Settaggi.TryGetValue("DESCDB", Nothing) Then
                        DescrizioneDB = _Settaggi("DESCDB").ToString
                    End If
                    ' For a super user, a blank model or key falls back to the built-in defaults
                    ' in MMain.
                    If MMain.NT.SuperU Then
                        If ModelloAI = "" Then ModelloAI = MMain.ModelloAI_LANVEBEX
                        If ChiaveAI = "" Then ChiaveAI = MMain.ChiaveAI_LANVEBEX
                    End If

                    ' The client is built once, on the first assignment that yields the matching
                    ' model. Later assignments do not change its KEYAPI.
                    If IsNothing(CAI) Then
                        If ModelloAI = MMain.ModelloAI_LANVEBEX Then
                            CAI = New COpenAIZenrerex
                            CAI.KEYAPI = ChiaveAI
                        End If
                    End If
                    'da qua in poi solo se esiste la descrizione
                    If DescrizioneDB <> "" Then
                        ' The stored description is passed through IstruzioniAI, and that result
                        ' is what InviaRichiesta sends with each request.
                        DescrizioneDB = MMain.DB.IstruzioniAI(DescrizioneDB)
                    End If
                End If
            End Set
        End Property
        Public Property ReportBase As CReportBase Implements IReport.ReportBase
            Get
                ' This report has no CReportBase: the getter always returns Nothing and the setter
                ' discards its value.
                Return Nothing
            End Get
            Set(value As CReportBase)
            End Set
        End Property

        ''' <summary>
        ''' These IReport members do nothing in this report.
        ''' </summary>
        Public Sub PremutoBottoneAzioni() Implements IReport.PremutoBottoneAzioni
        End Sub

        Public Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Implements IReport.PremoBottonePOP
        End Sub

        Public Sub Process() Implements IReport.Process
        End Sub

        Public Sub ControllaValori(F As FSceltaSuVGriglia) Implements IReport.ControllaValori
        End Sub

        Public Sub Aggiorna() Implements IReport.Aggiorna

        End Sub


        ''' <summary>
        ''' Fills the dialog from the JSON string and returns new JSON with only MODELAI, KEYAI and
        ''' DESCDB. If the dialog is closed with X, the input string comes back unchanged. On an
        ''' exception it sets code E338AI and returns "".
        ''' </summary>
        Public Function Impostazioni(StringaImpostazioni As String, ByRef errore As CPocketSell.CErrore) As String Implements IReport.Impostazioni
            errore.Reset()
            Try
                Dim F As New FSceltaSuVGriglia
                F.Text = MMain.NT.TR("REPORTSETTING")
                F.AggiungiRiga(MMain.NT.TR("MODELAI"), "MODELLOAI", FSceltaSuVGriglia.TipoRiga.ListaAI, Nothing)
                F.AggiungiRiga(MMain.NT.TR("KEYAI"), "CHIAVEAI", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
                F.AggiungiRiga(MMain.NT.TR("DESCFORAI"), "DESCDB", FSceltaSuVGriglia.TipoRiga.DescrizioneAI, Nothing)

                ' A null deserialization result is replaced with an empty dictionary, so the
                ' dialog opens with blank rows.
                Dim impdb As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringaImpostazioni)
                If IsNothing(impdb) Then impdb = New Dictionary(Of String, Object)
                If impdb.ContainsKey("MODELAI") Then
                    F.Valore("MODELLOAI") = impdb("MODELAI")
                End If
                If impdb.ContainsKey("KEYAI") Then
                    F.Valore("CHIAVEAI") = impdb("KEYAI")
                End If

                If impdb.ContainsKey("DESCDB") Then
                    F.Valore("DESCDB") = impdb("DESCDB")
                End If

                F.ShowDialog()
                If F.ChiusoConX Then Return StringaImpostazioni

                ' COLUMNS is not copied into the returned JSON, so a saved column layout is absent
                ' from this result.
                Dim nuoveimpostazioni As New Dictionary(Of String, Object)
                nuoveimpostazioni.Add("MODELAI", F.Valore("MODELLOAI"))
                nuoveimpostazioni.Add("KEYAI", F.Valore("CHIAVEAI"))
                nuoveimpostazioni.Add("DESCDB", F.Valore("DESCDB"))
                Return JsonConvert.SerializeObject(nuoveimpostazioni)
            Catch ex As Exception
                errore.CodiceErrore = "E338AI"
                errore.MessaggioErrore = ex.Message
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Runs four checks in order: user enabled, key present, description present, client
        ''' created. The first failed check shows its message and stops.
        ''' </summary>
        Private Sub InviaRichiesta()
            Try
                If Not UtenteAbilitato Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("USERNOTAUTH"))
                    Return
                End If
                If ChiaveAI = "" Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("KEYAINOTCOMP"))
                    Return
                End If
                If DescrizioneDB = "" Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("DBAINODESC"))
                    Return
                End If
                If IsNothing(CAI) Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("NOMODELAI"))
                    Return
                End If

                ' The reply nests three levels. chiamata.result must be OK, then
                ' body.result.result must not be KO, then body.result.data.error must be false.
                ' Only then is data.records read.
                Dim chiamata As JObject = CAI.sendrequest("SQL", TextEdit1.Text, DescrizioneDB)
                If chiamata("result").ToString = "OK" Then
                    Dim splittedchiamata As JObject = chiamata("body")
                    Dim question As String = splittedchiamata("query").ToString
                    Dim responseresult As JObject = splittedchiamata("result")
                    If (responseresult("result").ToString = "KO") Then
                        MMain.FM.VisualizzaErrore(responseresult("error_message").ToString)
                        Return
                    End If
                    Dim splittedresponse As JObject = responseresult("data")
                    If CBool(splittedresponse("error")) Then
                        MMain.FM.VisualizzaErrore(splittedresponse("error_message").ToString)
                        Return
                    End If
                    ' Raised before Columns.Clear, because clearing and rebinding fire the
                    ' ColumnPositionChanged and ColumnWidthChanged handlers.
                    BloccaRiordinoColonne = True
                    VistaGriglia.Columns.Clear()

                    Dim records As JArray = splittedresponse("records")

                    Dim colonnedatatime As New List(Of String)
                    'in tabella_debug i dati vengono passati usando query bind con (i parametri) cosi da poter valorizzare qualunque dato
                    'in questa griglia i dati vengono popolati in un Datatable (quindi query bind come valori stringa)
                    'Quindi gestisco in maniera particolare il recupero del tipo dato per 
                    'Permettere le formattazioni personalizzate sullo stile delle colonne, 
                    'INTERO/VIRGOLA
                    'DATA/DATATIME
                    'Resta il testo su cui non posso gestire opzioni particolari tranne abilitare/disabilitare salti riga sulla cella
                    'quindi trasfrmeo la query bind fatta con istruzioni AI in qualcosa di utilizzabile con il Datatable
                    'nel caso 14 cifre sia una data mentre il campo è un numero intero a 14 cifre avrò una visualizzazione di data invece che di numero intero
                    'prerò questo rischio, piu facilmente mi aspetto che un campo stringa abbia non piu di 10 caratteri (esempio marca)

                    Dim ColonneDB As New DataTable
                    ' Column types come from the first record only. A JSON string becomes String.
                    ' A value whose text is exactly 14 characters becomes DateTime if NumToTid
                    ' accepts it, otherwise Double.
                    ' Anything else, including null and boolean, becomes Double.
                    For Each riga As JObject In records
                        For Each x In riga.Properties
                            If x.Value.Type = JTokenType.String Then
                                Dim colonna As New DataColumn
                                colonna.ColumnName = x.Name
                                colonna.DataType = System.Type.GetType("System.String")
                                ColonneDB.Columns.Add(colonna)
                            ElseIf Len(x.Value.ToString) = 14 Then
                                ' Length counts every character of the value's text. For example,
                                ' 1234567890.123 has 14 characters, the point included, so it is
                                ' also tested with NumToTid.
                                If MMain.NT.NumToTid(CDbl(x.Value), True) <> Nothing Then
                                    Dim colonna As New DataColumn
                                    colonna.ColumnName = x.Name
                                    colonna.DataType = System.Type.GetType("System.DateTime")
                                    ColonneDB.Columns.Add(colonna)
                                    colonnedatatime.Add(x.Name)
                                Else
                                    Dim colonna As New DataColumn
                                    colonna.ColumnName = x.Name
                                    colonna.DataType = System.Type.GetType("System.Double")
                                    ColonneDB.Columns.Add(colonna)
                                End If
                            Else
                                Dim colonna As New DataColumn
                                colonna.ColumnName = x.Name
                                colonna.DataType = System.Type.GetType("System.Double")
                                ColonneDB.Columns.Add(colonna)

                            End If
                        Next
                        ' Only the first record decides the columns. An empty records array leaves
                        ' the table with no columns and no rows.
                        Exit For
                    Next

                    ' ColonneDB was created with New just above, so this block always runs.
                    If Not IsNothing(ColonneDB) Then
                        For Each riga As JObject In records
                            Dim rigadg As DataRow = ColonneDB.NewRow
                            For Each cnm As DataColumn In ColonneDB.Columns
                                If colonnedatatime.Contains(cnm.ColumnName) Then
                                    ' A zero in a date column leaves the cell DBNull instead of
                                    ' converting it.
                                    If CDbl(riga(cnm.ColumnName)) <> 0 Then
                                        rigadg(cnm.ColumnName) = MMain.NT.NumToTid(CDbl(riga(cnm.ColumnName)), False)
                                    End If
                                Else
                                    ' Values from later records must convert to the type chosen
                                    ' from the first record, or the Catch below reports the error.
                                    rigadg(cnm.ColumnName) = riga(cnm.ColumnName)
                                End If
                            Next
                            ColonneDB.Rows.Add(rigadg)
                        Next
                        Dim nrig = ColonneDB.Rows.Count
                        ' With the columns cleared, the view builds its columns from the bound
                        ' DataTable, so the loop below finds them.
                        Griglia.DataSource = ColonneDB
                        nrig = ColonneDB.Rows.Count
                    End If

                    For Each col As DevExpress.XtraGrid.Columns.GridColumn In VistaGriglia.Columns
                        If colonnenascoste.Contains(col.FieldName) Then col.Visible = False
                        ' Mid(name, 1, n) is the first n characters. A field such as "dat_x"
                        ' starts with "dat_" and is hidden.
                        If Mid(col.FieldName, 1, 6) = "gguid_" Then col.Visible = False
                        If Mid(col.FieldName, 1, 4) = "dat_" Then col.Visible = False
                        If Mid(col.FieldName, 1, 6) = "thumb_" Then col.Visible = False
                        If Mid(col.FieldName, 1, 4) = "lat_" Then col.Visible = False
                        If Mid(col.FieldName, 1, 4) = "lng_" Then col.Visible = False
                        ' The saved layout is matched by field name. Columns not in the saved list
                        ' keep the position and width the grid gave them.
                        If _Settaggi.TryGetValue("COLUMNS", Nothing) Then
                            For Each c As JObject In _Settaggi("COLUMNS")
                                If c("fieldname").ToString() = col.FieldName Then
                                    col.VisibleIndex = CInt(c("vindex"))
                                    col.Width = CInt(c("width"))
                                End If
                            Next
                        End If
                    Next

                    ' Reached only if nothing above threw. After an exception the Catch block
                    ' clears the flag.
                    BloccaRiordinoColonne = False
                    'se sono arrivato qui lo salvo a memoria
                    TextEdit1.Properties.Items.Insert(0, TextEdit1.Text)
                    ' The query text is added at the top of the drop-down history, and the box is
                    ' cleared, only after the results are shown.
                    TextEdit1.Text = ""
                Else
                    ' Outer failure: the top-level result was not OK, so its error_message is
                    ' shown.
                    MMain.FM.VisualizzaErrore(chiamata("error_message").ToString)
                End If
            Catch ex As Exception
                ' Clears the flag so a failed request does not block later layout saves.
                BloccaRiordinoColonne = False
                MMain.FM.VisualizzaErrore(ex.Message)
            End Try
        End Sub

        Private Sub TextEdit1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextEdit1.KeyDown
            ' Enter with an empty box sends nothing.
            If e.KeyCode = Keys.Enter And TextEdit1.Text <> "" Then
                InviaRichiesta()
            End If
        End Sub

        Private Sub VistaGriglia_ColumnPositionChanged(sender As Object, e As EventArgs) Handles VistaGriglia.ColumnPositionChanged
            SalvaColonne()
        End Sub
        ''' <summary>
        ''' Records each column's field name, visible index and width. It stores them in _Settaggi,
        ''' so the next InviaRichiesta reapplies them, then writes them to so_reports together with
        ''' MODELAI, KEYAI and DESCDB. Any exception is swallowed silently.
        ''' </summary>
        Private Sub SalvaColonne()
            Try
                If BloccaRiordinoColonne Then Return
                Dim ListaColonne As New JArray
                For Each col As DevExpress.XtraGrid.Columns.GridColumn In VistaGriglia.Columns
                    Dim colonna As New JObject
                    colonna.Add("fieldname", col.FieldName)
                    colonna.Add("vindex", col.VisibleIndex)
                    colonna.Add("width", col.Width)
                    ListaColonne.Add(colonna)
                Next
                Dim impdb As New Dictionary(Of String, Object)
                impdb.Add("MODELAI", ModelloAI)
                impdb.Add("KEYAI", ChiaveAI)
                impdb.Add("DESCDB", DescrizioneDB)
                impdb.Add("COLUMNS", ListaColonne)
                'qua vanno messi solo quelli principali
                If _Settaggi.TryGetValue("COLUMNS", Nothing) Then
                    _Settaggi("COLUMNS") = ListaColonne
                Else
                    _Settaggi.Add("COLUMNS", ListaColonne)
                End If

                Dim impostazioni As String = JsonConvert.SerializeObject(impdb)
                ' tid is set from NTID. The settings JSON and GGUID pass through CONVAP before
                ' going between single quotes.
                Dim SQL = "UPDATE so_reports SET tid=" & MMain.NT.NTID() & ","
                SQL &= "reportbody='" & MMain.NT.CONVAP(impostazioni) & "' WHERE gguid='" & MMain.NT.CONVAP(GGUID) & "'"

                ' If the update fails, the message from MMain.Errore is shown.
                If Not MMain.NT.Sistema.EseguiSQL(SQL, MMain.Errore, "277", False) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Return
                End If

            Catch EX As Exception
            End Try
        End Sub

        Private Sub VistaGriglia_ColumnWidthChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.ColumnEventArgs) Handles VistaGriglia.ColumnWidthChanged
            SalvaColonne()
        End Sub

        ''' <summary>
        ''' Builds a three-item pop-up menu. Each item's tag is a one-element array read by
        ''' PremoBottone. The menu opens 5 pixels below the button.
        ''' </summary>
        Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
            MMain.FM.ResettaPopMenu()
            Dim listab As New List(Of DevExpress.XtraBars.BarItem)
            Dim B As DevExpress.XtraBars.BarItem
            B = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("SELECTCOLUMNS"), New Object() {"SCELTACOLONNE"}, My.Resources.Resources.table_header32, True)
            AddHandler B.ItemClick, AddressOf PremoBottone

            B = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("EXPORT"), New Object() {"ESPORTA"}, My.Resources.Resources.export32, True)
            AddHandler B.ItemClick, AddressOf PremoBottone

            B = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("PRINTER"), New Object() {"STAMPAGRIGLIA"}, My.Resources.Resources.printer32, True)
            AddHandler B.ItemClick, AddressOf PremoBottone

            ' The menu is shown only if at least one item was added.
            If MMain.FM.BottoniMenuPop.Count > 0 Then
                MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
                Dim Posizione As Point = SimpleButton1.PointToScreen(New Point(0, SimpleButton1.Height + 5))
                MMain.FM.PM.ShowPopup(Posizione)
            End If
        End Sub
        Public Sub PremoBottone(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
            Try
                ' Dispatches on the first element of the item's tag, as set in
                ' SimpleButton1_Click.
                Select Case e.Item.Tag(0)
                    Case "SCELTACOLONNE"
                        VistaGriglia.ColumnsCustomization()
                    Case "ESPORTA"
                        ' Exports the grid and shows either the error from MMain.Errore or a
                        ' confirmation.
                        If Not MMain.NT.EsportaGriglia(Griglia, MMain.Errore, MMain.NT.TR("DATAGRID")) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Else
                            MMain.FM.VisualizzaConferma(MMain.NT.TR("EXPORTDATACOMPLETE"))
                        End If
                    Case "STAMPAGRIGLIA"
                        ' Prints the grid in landscape, with 38-hundredths-of-an-inch margins on
                        ' every side, and opens a preview using the grid's look and feel.
                        VistaGriglia.OptionsPrint.UsePrintStyles = True
                        Dim pcl As New DevExpress.XtraPrinting.PrintableComponentLink(New DevExpress.XtraPrinting.PrintingSystem())
                        pcl.Margins = New System.Drawing.Printing.Margins(38, 38, 38, 38)
                        pcl.Landscape = True
                        pcl.Component = Griglia
                        pcl.Margins.Right = 38
                        pcl.Margins.Left = 38
                        pcl.Margins.Top = 38
                        pcl.Margins.Bottom = 38
                        pcl.CreateDocument(True)
                        pcl.ShowPreview(Griglia.LookAndFeel)

                End Select
            Catch Ex As Exception
                ' Restores the default cursor before showing the error.
                Cursor = Cursors.Default
                MMain.FM.VisualizzaErrore(Ex.Message)
            End Try
        End Sub
    End Class
