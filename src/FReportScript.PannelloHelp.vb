' Drives the script editors and the help side panel of the report script form. The three
' FastColoredTextBox editors share delayed handlers that rebuild indentation-based folding and
' highlight repeats of the word under the caret. Context buttons in the accordion help lists
' insert their stored text into the editor that owns the list. The nav buttons open or collapse
' the help column of the main panels and of every action in ListaAzioni. Closing with pending
' changes is intercepted and turned into a save prompt menu.
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports FastColoredTextBoxNS
Imports Newtonsoft.Json.Linq

Partial Class FReportScript
    Inherits DevExpress.XtraEditors.XtraForm

    'Report
#Region "Report"

    ''' <summary>
    ''' Rebuilds folding from indentation alone. Each non-blank line is compared with the previous
    ''' non-blank line, and both markers go on that previous line, named "m" plus an indent width.
    ''' </summary>
    Private Sub RC_TextChangedDelayed(ByVal sender As Object, ByVal e As TextChangedEventArgs) Handles RC1.TextChangedDelayed, RC2.TextChangedDelayed, RC3.TextChangedDelayed

        Dim tb As FastColoredTextBox = CType(sender, FastColoredTextBox)

        'clear folding markers
        tb.Range.ClearFoldingMarkers()

        Dim UltimoSpazio As Object
        Dim UltimaLinea As Object
        ' Any exception ends the scan silently, keeping the markers already set.
        Try

            'set folding markers
            For i As Integer = 0 To tb.LinesCount - 1
                Dim Linea As Object = tb.Item(i)
                Dim numspazi As Object = Linea.StartSpacesCount
                ' Lines made only of spaces are skipped, so blank lines inside a block neither
                ' open nor close it.
                If numspazi = Linea.Count Then Continue For
                ' Example: indents 0, 4, 0. At the second line, 0 < 4 puts start "m0" on the first
                ' line. At the third, 4 > 0 puts end "m0" on the second line. Start and end share
                ' the name, so the block folds.
                If UltimaLinea IsNot Nothing AndAlso UltimoSpazio < numspazi Then
                    tb.Item(UltimaLinea).FoldingStartMarker = "m" & UltimoSpazio.ToString
                ElseIf UltimoSpazio > numspazi Then
                    tb.Item(UltimaLinea).FoldingEndMarker = "m" & numspazi.ToString
                End If

                ' These are updated only for non-blank lines, so comparisons always skip over
                ' blank lines.
                UltimoSpazio = numspazi
                UltimaLinea = i

            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Highlights every visible occurrence of the word under the caret, but only when there is no
    ''' real selection and the word appears more than once.
    ''' </summary>
    Private Sub RC_SelectionChangedDelayed(ByVal sender As Object, ByVal e As EventArgs) Handles RC1.SelectionChangedDelayed, RC2.SelectionChangedDelayed, RC3.SelectionChangedDelayed

        Dim tb As FastColoredTextBox = CType(sender, FastColoredTextBox)

        ' The previous highlight is cleared first, so moving to another word or making a selection
        ' removes the old marks.
        tb.VisibleRange.ClearStyle(New Style() {StyleStessaParola})

        If tb.Selection.IsEmpty Then
            ' Expands from the caret over word characters. A caret between spaces yields an empty
            ' string and ends here.
            Dim Parola As String = tb.Selection.GetFragment("\w").text

            If Parola.Length = 0 Then Return

            ' The word is used as a search pattern over the visible text only. It also matches
            ' inside longer words, and off-screen repeats are not marked.
            Dim Celle() As Range = tb.VisibleRange.GetRanges(Parola).ToArray

            ' A single hit is the word itself, so nothing is highlighted.
            If Celle.Length <= 1 Then Return

            For Each R As Range In Celle
                R.SetStyle(StyleStessaParola)
            Next

        End If

    End Sub

#End Region

    'Finestra
    Private Sub FReportScript_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' The prompt appears only when MODATT is set, the main form exists and SimpleButton2 is
        ' enabled. Otherwise the form closes normally.
        If MODATT AndAlso Not IsNothing(MMain.FM) AndAlso SimpleButton2.Enabled Then
            MMain.FM.ResettaPopMenu()
            MMain.FM.AggiungiTestoPopMenu(MMain.NT.TR("SAVE?"), My.Resources.Resources.diskette32, True)
            ' Both items are wired to PremoBottonePOP and differ only in the string array passed
            ' with them.
            AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("YES"), {"SALVAECHIUDI"}, My.Resources.Resources.checkmark32, True).ItemClick, AddressOf Me.PremoBottonePOP
            AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("NO"), {"CHIUDI"}, My.Resources.Resources.close32, True).ItemClick, AddressOf Me.PremoBottonePOP
            MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
            MMain.FM.PM.ShowPopup(Control.MousePosition)


            ' Cancelling keeps the form open while the popup is shown, so closing after the prompt
            ' depends on the menu handler.
            e.Cancel = True
        End If
    End Sub

#Region "NCRules"


    Private Sub NavButton11_ElementClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton11.ElementClick

        'senza questo primo click il secondo (quello buono), darebbe come risultato da ridimensionare il pannello immediatamente a sinistra
        TableLayoutPanel1.ColumnStyles(1).Width = 0
        TableLayoutPanel8.ColumnStyles(1).Width = 0
        TableLayoutPanel12.ColumnStyles(1).Width = 0
        ' Each action in ListaAzioni has its own help column, which must be collapsed as well.
        For Each AZ As CReportScriptAZ In ListaAzioni
            AZ.TableLayoutPanel12.ColumnStyles(1).Width = 0
        Next

    End Sub

    Private Sub NavButton15_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton15.ElementClick

        'senza questo primo click il secondo (quello buono), darebbe come risultato da ridimensionare il pannello immediatamente a sinistra
        TableLayoutPanel1.ColumnStyles(1).Width = 0
        TableLayoutPanel8.ColumnStyles(1).Width = 0
        TableLayoutPanel12.ColumnStyles(1).Width = 0
        For Each AZ As CReportScriptAZ In ListaAzioni
            AZ.TableLayoutPanel12.ColumnStyles(1).Width = 0
        Next

    End Sub

    Private Sub NavButton16_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton16.ElementClick

        'senza questo primo click il secondo (quello buono), darebbe come risultato da ridimensionare il pannello immediatamente a sinistra
        TableLayoutPanel1.ColumnStyles(1).Width = 0
        TableLayoutPanel8.ColumnStyles(1).Width = 0
        TableLayoutPanel12.ColumnStyles(1).Width = 0
        For Each AZ As CReportScriptAZ In ListaAzioni
            AZ.TableLayoutPanel12.ColumnStyles(1).Width = 0
        Next

    End Sub

    ''' <summary>
    ''' Tag is a positional array of at least nine items, so the index order must match wherever the
    ''' tag is built. The local TableLayoutPanel1 hides the form field of the same name inside this
    ''' method.
    ''' </summary>
    Private Sub AccordionControl1_ContextButtonClick(sender As Object, e As ContextItemClickEventArgs) Handles AccordionControl2.ContextButtonClick, AccordionControl3.ContextButtonClick, AccordionControl1.ContextButtonClick

        Dim RegoleDefault As JObject = CType(e.Item.Tag(0), JObject)
        Dim RegoleFunzioni As JObject = CType(e.Item.Tag(1), JObject)
        Dim TableLayoutPanel1 As TableLayoutPanel = CType(e.Item.Tag(2), TableLayoutPanel)
        Dim RichTextBoxFields As XtraScrollableControl = CType(e.Item.Tag(3), XtraScrollableControl)
        Dim LblHK As Label = CType(e.Item.Tag(4), Label)
        Dim LblRule As Label = CType(e.Item.Tag(5), Label)
        Dim Lista As List(Of Control) = CType(e.Item.Tag(6), List(Of Control))
        Dim Testo As String = e.Item.Tag(7)
        Dim AC As AccordionControl = e.Item.Tag(8)

        ' Accordions 1, 4 and 5 feed RC1; 2, 7 and 8 feed RC2; 3, 9 and 10 feed RC3. Any other
        ' accordion is matched against the actions' lists.
        If AC.Equals(AccordionControl1) Or AC.Equals(AccordionControl4) Or AC.Equals(AccordionControl5) Then

            If Testo <> "" Then
                RC1.InsertText(Testo, True)
                RC1.Focus()
            End If

        ElseIf AC.Equals(AccordionControl2) Or AC.Equals(AccordionControl7) Or AC.Equals(AccordionControl8) Then

            If Testo <> "" Then
                RC2.InsertText(Testo, True)
                RC2.Focus()
            End If

        ElseIf AC.Equals(AccordionControl3) Or AC.Equals(AccordionControl9) Or AC.Equals(AccordionControl10) Then

            If Testo <> "" Then
                RC3.InsertText(Testo, True)
                RC3.Focus()
            End If
        Else
            ' Every action is checked, and text goes to the editor of the action whose
            ' AccordionControl3 raised the click.
            For Each az As CReportScriptAZ In ListaAzioni

                If az.AccordionControl3.Equals(AC) Then

                    If Testo <> "" Then
                        az.RC.InsertText(Testo, True)
                        az.RC.Focus()

                    End If

                End If

            Next
        End If


    End Sub

    ''' <summary>
    ''' The DarkGray back colour doubles as the open state of the help column: 300 pixels when open,
    ''' 0 when closed.
    ''' </summary>
    Private Sub NavButton18_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton18.ElementClick

        If NavButton18.Appearance.BackColor = Color.DarkGray Then
            ' New Color is Color.Empty, so the button loses DarkGray and the next click reopens
            ' the column.
            NavButton18.Appearance.BackColor = New Color


            TableLayoutPanel1.ColumnStyles(1).Width = 0
            TableLayoutPanel8.ColumnStyles(1).Width = 0
            TableLayoutPanel12.ColumnStyles(1).Width = 0
            For Each AZ As CReportScriptAZ In ListaAzioni
                AZ.TableLayoutPanel12.ColumnStyles(1).Width = 0
            Next

        Else
            NavButton18.Appearance.BackColor = Color.DarkGray

            TableLayoutPanel1.ColumnStyles(1).Width = 300
            TableLayoutPanel8.ColumnStyles(1).Width = 300
            TableLayoutPanel12.ColumnStyles(1).Width = 300

            For Each AZ As CReportScriptAZ In ListaAzioni
                AZ.TableLayoutPanel12.ColumnStyles(1).Width = 300
            Next

        End If

    End Sub

#End Region

End Class
