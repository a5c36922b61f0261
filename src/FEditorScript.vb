' Hosts a script editor: assigning Riga loads a data row's decrypted script body into the code box
' RC and shows its name and table in Label1. The check button compiles the text and reports the
' result. The save button encrypts the text back into the row, saves it through CEditor,
' recompiles it, and swaps the compiled script into the in-memory script list and index. A pop-up
' menu offers RTF or text export, printing and renaming. Riga must be set before any button is
' used, and CEditor before saving, since those handlers use both without null checks.
Imports DevExpress.XtraBars
Imports FastColoredTextBoxNS

Friend Class FEditorScript

    ''' <summary>
    ''' Holds the current script name; a rename changes it and save writes it back into the row.
    ''' </summary>
    Public NomeScript As String = ""
    Public NomeTabella As String = ""

    Private _CEditor As CEditorScript = Nothing
    Private _Riga As DataRow = Nothing

    Public Sub New()

        InitializeComponent()
        Me.LookAndFeel.SkinName = MMain.SkinFinestra
        Me.BackColor = MMain.NT.ColoreSfondo
        Me.Panel1.BackColor = MMain.NT.ColoreSfondo
        Me.TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo

        ' Fixed dark colours for the code box, set independently of the skin colours applied
        ' above.
        RC.BackColor = Color.FromArgb(30, 30, 30)
        RC.ForeColor = Color.FromArgb(212, 212, 212)
        RC.SelectionColor = Color.LightGreen
        RC.SyntaxHighlighter.CommentStyle = New TextStyle(New SolidBrush(Color.FromArgb(82, 153, 85)), Nothing, FontStyle.Italic)
        RC.SyntaxHighlighter.ClassNameStyle = New TextStyle(Brushes.Cyan, Nothing, FontStyle.Regular)
        RC.SyntaxHighlighter.StringStyle = New TextStyle(New SolidBrush(Color.FromArgb(206, 145, 91)), Nothing, FontStyle.Regular)
        RC.SyntaxHighlighter.FunctionsStyle = New TextStyle(New SolidBrush(Color.FromArgb(86, 135, 130)), Nothing, FontStyle.Regular)
        RC.SyntaxHighlighter.KeywordStyle = New TextStyle(New SolidBrush(Color.FromArgb(60, 201, 176)), Nothing, FontStyle.Regular)
        RC.SyntaxHighlighter.KeywordStyle2 = New TextStyle(New SolidBrush(Color.Cyan), Nothing, FontStyle.Regular)

    End Sub

    Public Property CEditor() As CEditorScript
        Get
            Return _CEditor
        End Get
        Set(ByVal value As CEditorScript)
            _CEditor = value
        End Set
    End Property
    ''' <summary>
    ''' Each assignment reloads the text and both names from the row, discarding any rename not yet
    ''' written to the row.
    ''' </summary>
    Public Property Riga() As DataRow
        Get
            Return _Riga
        End Get
        Set(ByVal value As DataRow)
            _Riga = value
            ' The stored body is encrypted, so it is decrypted before display; save reverses this
            ' with CRIPTA.
            Me.RC.Text = MMain.NT.DECRIPTA(Riga("scriptbody"), "")
            NomeScript = _Riga("scriptname")
            NomeTabella = _Riga("tablename")
            ' The table is shown only when present, e.g. name "Totals" with table "orders" gives
            ' "Totals (orders)".
            If _Riga("tablename") <> "" Then
                Me.Label1.Text = _Riga("scriptname") & " (" & _Riga("tablename") & ")"
            Else

                Me.Label1.Text = _Riga("scriptname")
            End If
        End Set
    End Property

    Private Sub SimpleButton3_Click(sender As Object, e As EventArgs) Handles SimpleButton3.Click
        Dim script As IScript

        ' Compiles without saving; a null result means failure, with the message left in
        ' MMain.Errore.
        script = MMain.NT.GeneraScript(RC.Text, False, CInt(_Riga("scripttype")), MMain.Errore)
        If IsNothing(script) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Return
        End If
        MMain.FM.VisualizzaConferma("Script controllato")

    End Sub

    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click

        Dim script As IScript

        ' Closing and posting the grid editor first commits any pending cell edit before this
        ' handler changes and saves the row.
        _CEditor.CTabella1.VistaGriglia.CloseEditor()
        _CEditor.CTabella1.VistaGriglia.PostEditor()

        _Riga("scriptbody") = MMain.NT.CRIPTA(RC.Text, "")
        _Riga("scriptname") = NomeScript
        ' NN is set to True whenever this form changes the row, as the rename path also does.
        _Riga("NN") = True

        ' Saving happens before compiling, so a script that fails to compile is still stored, but
        ' the cached compiled copies below stay unchanged because the handler returns first.
        If Not _CEditor.SalvaRiga(_Riga, MMain.Errore) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Return
        End If
        script = MMain.NT.GeneraScript(RC.Text, False, CInt(_Riga("scripttype")), MMain.Errore)
        If IsNothing(script) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Return
        End If

        ' Each entry is an object array of table, type, name and compiled script; only the first
        ' match gets the new compiled script.
        For Each sc As Object() In MMain.NT.Sistema.ElencoScript
            If sc(0) = _Riga("tablename") And sc(1) = _Riga("scripttype") And sc(2) = _Riga("scriptname") Then
                sc(3) = script
                Exit For
            End If
        Next

        ' The index key joins table and type with a dash, e.g. "orders-2"; only an existing key is
        ' replaced, never added.
        If MMain.NT.Sistema.IndiceScript.ContainsKey(_Riga("tablename") & "-" & _Riga("scripttype")) Then
            MMain.NT.Sistema.IndiceScript((_Riga("tablename") & "-" & _Riga("scripttype"))) = script
        End If

        If MMain.NT.Sistema.Cloud Then MMain.FM.EseguiSincroSilensioso()
        MMain.FM.VisualizzaConferma(MMain.NT.TR("SAVECOMPLETE"))

    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        ' Clears earlier pop-up items so repeated clicks do not stack entries.
        MMain.FM.ResettaPopMenu()

        Dim BDef As BarItem
        Dim BottoniMenu As New List(Of BarItem)

        ' The first element of the tag array is the command code that PremoBottonePOP dispatches
        ' on.
        BDef = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("FORMATRTF"), {"ESPORTARTF"}, My.Resources.Resources.file_format_rtf32, False)
        AddHandler BDef.ItemClick, AddressOf PremoBottonePOP
        BottoniMenu.Add(BDef)

        BDef = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("FORMATTXT"), {"ESPORTATXT"}, My.Resources.Resources.file_format_txt32, False)
        AddHandler BDef.ItemClick, AddressOf PremoBottonePOP
        BottoniMenu.Add(BDef)

        ' Groups the two export items under one submenu; print and rename are added as top-level
        ' items.
        MMain.FM.AggiungiMenuPopMenu(MMain.NT.TR("EXPORT"), My.Resources.Resources.export32, BottoniMenu, True)

        BDef = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("PRINTER"), {"STAMPA"}, My.Resources.Resources.printer32, True)
        AddHandler BDef.ItemClick, AddressOf PremoBottonePOP

        BDef = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("SCRIPTNAME"), {"NOMESCRIPT"}, My.Resources.Resources.edit32, True)
        AddHandler BDef.ItemClick, AddressOf PremoBottonePOP


        If MMain.FM.BottoniMenuPop.Count > 0 Then
            MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
            ' Opens the menu just under the button, 5 pixels below its bottom edge.
            Dim pbtInScreen As Point = Me.SimpleButton1.PointToScreen(New Point(0, Me.SimpleButton1.Height + 5))
            MMain.FM.PM.ShowPopup(pbtInScreen)
        End If

    End Sub

    Public Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim Funzione = e.Item.Tag(0)
        Select Case Funzione
            Case "NOMESCRIPT"
                ' An empty answer leaves the name unchanged.
                Dim tName As String = MMain.NT.CINPUT(MMain.NT.TR("SCRIPTNAME"), Me.NomeScript, False)
                If tName = "" Then Return
                If Not IsNothing(Me.CEditor) Then
                    ' Begin and End data update wrap the row change so the grid refreshes once;
                    ' without CEditor only the local name and label change.
                    With Me.CEditor.CTabella1.VistaGriglia
                        .BeginDataUpdate()
                        CType(Me.Riga, DataRow)("scriptname") = tName
                        CType(Me.Riga, DataRow)("NN") = True
                        .EndDataUpdate()
                    End With
                End If
                Me.NomeScript = tName
                If Me.NomeTabella <> "" Then
                    Me.Label1.Text = Me.NomeScript & " (" & Me.NomeTabella & ")"
                Else
                    Me.Label1.Text = Me.NomeScript
                End If
            Case "ESPORTARTF"
                Dim ris As DialogResult

                ' The suggested file name comes from the label text with forbidden characters
                ' replaced.
                Using Salva As New SaveFileDialog With {
                 .Filter = MMain.NT.TR("FILETYPERTF"),
                 .Title = MMain.NT.TR("NAMEFILEEXPORT"),
                 .CheckPathExists = True,
                 .FileName = MMain.NT.RimpiazzaCaratteriVietati(Me.Label1.Text) & ".rtf"
                }

                ris = Salva.ShowDialog()

                ' Leaving inside Using still disposes the dialog.
                If Salva.FileName = "" Or ris <> DialogResult.OK Then
                    Exit Sub
                End If

                ' RTF output keeps the highlighting colours; the text export below writes plain
                ' UTF-8 text.
                System.IO.File.WriteAllText(Salva.FileName, RC.Rtf)
                End Using

            Case "ESPORTATXT"

                Dim ris As DialogResult

                Using Salva As New SaveFileDialog() With {
                    .Filter = MMain.NT.TR("FILETYPETXT"),
                    .Title = MMain.NT.TR("NAMEFILEEXPORT"),
                    .CheckPathExists = True,
                    .FileName = MMain.NT.RimpiazzaCaratteriVietati(Me.Label1.Text) & ".txt"
                }

                ris = Salva.ShowDialog()

                If Salva.FileName = "" Or ris <> DialogResult.OK Then
                    Exit Sub
                End If

                RC.SaveToFile(Salva.FileName, System.Text.Encoding.UTF8)
                End Using

            Case "STAMPA"
                ' Prints the code box on A4 portrait with margins of 38 hundredths of an inch per
                ' side, shows a preview, then disposes the link and its printing system after the
                ' preview closes.
                Dim printing As New DevExpress.XtraPrinting.PrintableComponentLink(New DevExpress.XtraPrinting.PrintingSystem)
                printing.Margins = New System.Drawing.Printing.Margins(38, 38, 38, 38)
                printing.Landscape = False
                printing.PaperKind = System.Drawing.Printing.PaperKind.A4
                printing.Component = Me.RC
                printing.Margins.Right = 38
                printing.Margins.Left = 38
                printing.Margins.Top = 38
                printing.Margins.Bottom = 38


                printing.CreateDocument(True)
                printing.ShowPreviewDialog()
                printing.PrintingSystem.Dispose()
                printing.Dispose()


        End Select

    End Sub

End Class
