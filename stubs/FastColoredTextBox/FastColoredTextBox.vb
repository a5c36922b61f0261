' Stand-in for FastColoredTextBox (FastColoredTextBoxNS): a RichTextBox code editor with regex styles,
' simple Lua colouring, find/replace boxes and an autocomplete list. Covers only what Zenrerex calls;
' written from the program's callers.
Imports System.Text.RegularExpressions

Namespace FastColoredTextBoxNS

    Public Enum Language
        Custom
        CSharp
        VB
        HTML
        XML
        SQL
        PHP
        JS
        Lua
    End Enum

    Public MustInherit Class Style
        Friend MustOverride Sub Applica(tb As RichTextBox)
    End Class
    Public Class TextStyle
        Inherits Style
        Public ForeBrush, BackgroundBrush As Brush
        Public FontStyle As FontStyle
        Public Sub New(foreBrush As Brush, backgroundBrush As Brush, fontStyle As FontStyle)
            Me.ForeBrush = foreBrush : Me.BackgroundBrush = backgroundBrush : Me.FontStyle = fontStyle
        End Sub
        ''' <summary>
        ''' BackgroundBrush is ignored, and only a SolidBrush fore colour is applied, whereas the
        ''' library's TextStyle also fills the background with that brush.
        ''' </summary>
        Friend Overrides Sub Applica(tb As RichTextBox)
            If TypeOf ForeBrush Is SolidBrush Then tb.SelectionColor = CType(ForeBrush, SolidBrush).Color
            If FontStyle <> FontStyle.Regular Then tb.SelectionFont = New Font(tb.Font, FontStyle)
        End Sub
    End Class
    Public Class MarkerStyle
        Inherits Style
        Public BackgroundBrush As Brush
        Public Sub New(backgroundBrush As Brush)
            Me.BackgroundBrush = backgroundBrush
        End Sub
        ''' <summary>
        ''' The brush's alpha is replaced with 255, so the marker is opaque, while the library draws
        ''' the brush as given.
        ''' </summary>
        Friend Overrides Sub Applica(tb As RichTextBox)
            If TypeOf BackgroundBrush Is SolidBrush Then tb.SelectionBackColor = Color.FromArgb(255, CType(BackgroundBrush, SolidBrush).Color)
        End Sub
    End Class

    <Serializable> Public Class ServiceColors
    End Class

    Public Class SyntaxHighlighter
        Public StringStyle, CommentStyle, KeywordStyle, KeywordStyle2, FunctionsStyle, ClassNameStyle As Style
    End Class

    Public Class Line
        Public Property FoldingStartMarker As String
        Public Property FoldingEndMarker As String
    End Class

    ''' <summary>A span of the text (0-based, end exclusive).</summary>
    Public Class Range
        Private ReadOnly tb As FastColoredTextBox
        Public ReadOnly Start, [End] As Integer
        Friend Sub New(tb As FastColoredTextBox, s As Integer, e As Integer)
            Me.tb = tb : Start = s : [End] = e
        End Sub
        Public ReadOnly Property Text As String
            Get
                Return tb.Text.Substring(Start, [End] - Start)
            End Get
        End Property
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Start = [End]
            End Get
        End Property
        Public Function GetRanges(pattern As String) As IEnumerable(Of Range)
            Return Regex.Matches(Text, pattern).Cast(Of Match).Select(Function(m) New Range(tb, Start + m.Index, Start + m.Index + m.Length)).ToList()
        End Function
        Public Sub SetStyle(st As Style)
            tb.Colora(st, Start, [End] - Start)
        End Sub
        Public Sub SetStyle(st As Style, pattern As String, Optional options As RegexOptions = RegexOptions.None)
            For Each m As Match In Regex.Matches(Text, pattern, options)
                tb.Colora(st, Start + m.Index, m.Length)
            Next
        End Sub
        ''' <summary>
        ''' The styles argument is ignored, and every format on the span is reset to the box's plain
        ''' colour and font, while the library removes only the styles passed.
        ''' </summary>
        Public Sub ClearStyle(ParamArray styles As Style())
            tb.Colora(Nothing, Start, [End] - Start)
        End Sub
        ''' <summary>
        ''' Clears the markers of every Line created so far, not only of the lines inside this range
        ''' as the library does.
        ''' </summary>
        Public Sub ClearFoldingMarkers()
            For Each l In tb.Righe.Values : l.FoldingStartMarker = Nothing : l.FoldingEndMarker = Nothing : Next
        End Sub
        ''' <summary>The characters matching the pattern around the start.</summary>
        Public Function GetFragment(pattern As String) As Range
            Dim t = tb.Text, r As New Regex("^" & pattern & "$"), s = Start, e = Start
            Do While s > 0 AndAlso r.IsMatch(t(s - 1)) : s -= 1 : Loop
            Do While e < t.Length AndAlso r.IsMatch(t(e)) : e += 1 : Loop
            Return New Range(tb, s, e)
        End Function
    End Class

    Public Class TextChangedEventArgs
        Inherits EventArgs
        Public Property ChangedRange As Range
    End Class

    ''' <summary>
    ''' Derives from RichTextBox and paints spans through its selection formatting, so styles
    ''' overwrite one another in the order they are set, and the last one on a character wins; the
    ''' library instead stacks styles as layers on its own control.
    ''' </summary>
    Public Class FastColoredTextBox
        Inherits RichTextBox
        Implements ISupportInitialize

        Private _colorando As Boolean
        Private WithEvents Ritardo As New Timer With {.Interval = 300}
        Private WithEvents RitardoSel As New Timer With {.Interval = 200}
        Friend Righe As New Dictionary(Of Integer, Line)
        Public Property Language As Language
        Public ReadOnly Property SyntaxHighlighter As New SyntaxHighlighter
        ''' <summary>
        ''' Only stored here, so the selection is still painted with the RichTextBox's own colours.
        ''' </summary>
        Public Shadows Property SelectionColor As Color = Color.Blue
        Public Property Paddings As Padding
        Public Property Zoom As Integer = 100
        ''' <summary>
        ''' These are fixed numbers here, not measured from the font as in the library.
        ''' </summary>
        Public Property CharHeight As Integer = 14
        Public Property CharWidth As Integer = 8
        Public Property AutoScrollMinSize As Size
        Public Property BackBrush As Brush
        Public Property DisabledColor As Color
        Public Property IsReplaceMode As Boolean
        Public Property ServiceColors As ServiceColors
        Public Property AutoCompleteBracketsList As Char()
        Public Shadows Event TextChanged(sender As Object, e As TextChangedEventArgs)
        Public Event TextChangedDelayed(sender As Object, e As TextChangedEventArgs)
        Public Event SelectionChangedDelayed As EventHandler

        Public Sub New()
            AcceptsTab = True : WordWrap = False : HideSelection = False : DetectUrls = False
            Font = New Font(FontFamily.GenericMonospace, 10)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property Styles As Style()
            Get
                With SyntaxHighlighter
                    Return { .StringStyle, .CommentStyle, .KeywordStyle2, .KeywordStyle, .FunctionsStyle, .ClassNameStyle}
                End With
            End Get
        End Property
        ''' <summary>
        ''' Any index, even one past the last line, creates and keeps a Line here, while the
        ''' library's indexer throws for an index outside its lines.
        ''' </summary>
        Default Public ReadOnly Property Item(i As Integer) As Line
            Get
                If Not Righe.ContainsKey(i) Then Righe(i) = New Line
                Return Righe(i)
            End Get
        End Property
        Public ReadOnly Property LinesCount As Integer
            Get
                Return Lines.Length
            End Get
        End Property
        Public ReadOnly Property Range As Range
            Get
                Return New Range(Me, 0, TextLength)
            End Get
        End Property
        ''' <summary>
        ''' This is always the whole text here, not just the lines on screen.
        ''' </summary>
        Public ReadOnly Property VisibleRange As Range
            Get
                Return Range
            End Get
        End Property
        Public ReadOnly Property Selection As Range
            Get
                Return New Range(Me, SelectionStart, SelectionStart + SelectionLength)
            End Get
        End Property

        ''' <summary>
        ''' jumpToCaret is ignored.
        ''' </summary>
        Public Sub InsertText(testo As String, Optional jumpToCaret As Boolean = True)
            SelectedText = If(testo, "")
        End Sub
        Public Sub SaveToFile(path As String, enc As System.Text.Encoding)
            IO.File.WriteAllText(path, Text, enc)
        End Sub

        ''' <summary>Paints a span with a style (Nothing = plain), keeping the caret.</summary>
        Friend Sub Colora(st As Style, start As Integer, len As Integer)
            If len <= 0 Then Return
            Dim s = SelectionStart, l = SelectionLength
            _colorando = True
            Try
                MyBase.Select(start, len)
                If st Is Nothing Then
                    MyBase.SelectionColor = ForeColor : SelectionBackColor = BackColor : SelectionFont = Font
                Else
                    st.Applica(Me)
                End If
                MyBase.Select(s, l)
            Finally
                _colorando = False
            End Try
        End Sub
        Private Sub EvidenziaLua()
            Dim r = Range
            r.ClearStyle()
            r.SetStyle(SyntaxHighlighter.KeywordStyle, "\b(and|break|do|else|elseif|end|false|for|function|if|in|local|nil|not|or|repeat|return|then|true|until|while)\b")
            r.SetStyle(SyntaxHighlighter.StringStyle, """[^""\n]*""|'[^'\n]*'")
            r.SetStyle(SyntaxHighlighter.CommentStyle, "--[^\n]*", RegexOptions.Multiline)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            If _colorando Then Return
            MyBase.OnTextChanged(e)
            ' ChangedRange is always the whole text here, not the edited span.
            RaiseEvent TextChanged(Me, New TextChangedEventArgs With {.ChangedRange = Range})
            Ritardo.Stop() : Ritardo.Start()
        End Sub
        Private Sub Ritardo_Tick(sender As Object, e As EventArgs) Handles Ritardo.Tick
            Ritardo.Stop()
            ' Only Lua gets colouring, so every other Language value leaves the text plain.
            If Language = Language.Lua Then EvidenziaLua()
            RaiseEvent TextChangedDelayed(Me, New TextChangedEventArgs With {.ChangedRange = Range})
        End Sub
        Protected Overrides Sub OnSelectionChanged(e As EventArgs)
            MyBase.OnSelectionChanged(e)
            If Not _colorando Then RitardoSel.Stop() : RitardoSel.Start()
        End Sub
        Private Sub RitardoSel_Tick(sender As Object, e As EventArgs) Handles RitardoSel.Tick
            RitardoSel.Stop()
            RaiseEvent SelectionChangedDelayed(Me, EventArgs.Empty)
        End Sub

        ' ---- find / replace ----
        Public Sub ShowFindDialog()
            Finestra(False)
        End Sub
        Public Sub ShowReplaceDialog()
            Finestra(True)
        End Sub
        Private Sub Finestra(sostituisci As Boolean)
            Dim f As New Form With {.Text = If(sostituisci, "Replace", "Find"), .FormBorderStyle = FormBorderStyle.FixedToolWindow, .Size = New Size(360, If(sostituisci, 130, 100)), .StartPosition = FormStartPosition.CenterParent}
            Dim cerca As New TextBox With {.Location = New Point(8, 8), .Width = 240, .Text = SelectedText}
            Dim sost As New TextBox With {.Location = New Point(8, 36), .Width = 240, .Visible = sostituisci}
            Dim avanti As New Button With {.Text = "Find next", .Location = New Point(256, 6), .Width = 88}
            Dim tutto As New Button With {.Text = "Replace all", .Location = New Point(256, 34), .Width = 88, .Visible = sostituisci}
            AddHandler avanti.Click, Sub()
                                         If cerca.Text = "" Then Return
                                         Dim i = Text.IndexOf(cerca.Text, SelectionStart + SelectionLength, StringComparison.CurrentCultureIgnoreCase)
                                         If i < 0 Then i = Text.IndexOf(cerca.Text, StringComparison.CurrentCultureIgnoreCase)
                                         If i >= 0 Then MyBase.Select(i, cerca.Text.Length) : ScrollToCaret()
                                     End Sub
            AddHandler tutto.Click, Sub()
                                        If cerca.Text <> "" Then Text = Regex.Replace(Text, Regex.Escape(cerca.Text), sost.Text.Replace("$", "$$"), RegexOptions.IgnoreCase)
                                    End Sub
            f.Controls.AddRange({cerca, sost, avanti, tutto})
            f.AcceptButton = avanti
            f.Show(FindForm())
        End Sub
    End Class

    ''' <summary>A plain strip beside the editor (the map is not drawn).</summary>
    Public Class DocumentMap
        Inherits Control
        Public Property Target As FastColoredTextBox
    End Class

    Public Class AutocompleteItem
        Public Property Text As String
        Public Property ToolTipTitle As String
        Public Property ToolTipText As String
        Public Sub New(text As String)
            Me.Text = text
        End Sub
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class
    ''' <summary>Matches the part after the last dot of the fragment.</summary>
    Public Class MethodAutocompleteItem
        Inherits AutocompleteItem
        Public Sub New(text As String)
            MyBase.New(text)
        End Sub
    End Class

    Public Class AutocompleteMenuItems
        Friend Fonte As IEnumerable(Of AutocompleteItem)
        Public Sub SetAutocompleteItems(items As IEnumerable(Of AutocompleteItem))
            Fonte = items
        End Sub
        Public Sub SetAutocompleteItems(items As IEnumerable(Of String))
            Fonte = items.Select(Function(s) New AutocompleteItem(s)).ToList()
        End Sub
    End Class

    ''' <summary>A drop-down list of the items matching the fragment at the caret; Enter, Tab or a click inserts.</summary>
    Public Class AutocompleteMenu
        Inherits ContextMenuStrip
        Private WithEvents Tb As FastColoredTextBox
        Public ReadOnly Property Items As New AutocompleteMenuItems
        Public Shadows Property ShowItemToolTips As Boolean
        Public Property AllowTabKey As Boolean
        Public Property SearchPattern As String = "[\w\.]"
        Public Property Fragment As Range
        Public Sub New(tb As FastColoredTextBox)
            Me.Tb = tb
            Fragment = New Range(tb, 0, 0)
        End Sub
        Private Sub Tb_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb.KeyUp
            If e.Control OrElse e.Alt OrElse e.KeyCode = Keys.Escape OrElse e.KeyCode = Keys.Enter Then Return
            Dim sel = Tb.Selection
            If Not sel.IsEmpty OrElse Items.Fonte Is Nothing Then Return
            Dim s = sel.Start
            Do While s > 0 AndAlso Regex.IsMatch(Tb.Text(s - 1), SearchPattern) : s -= 1 : Loop
            Fragment = New Range(Tb, s, sel.Start)
            Dim parte = Fragment.Text.Substring(Fragment.Text.LastIndexOf("."c) + 1)
            ' The text after the last dot is what is matched for every item, so a plain
            ' AutocompleteItem behaves here as a MethodAutocompleteItem does in the library.
            Dim voci = Items.Fonte.Where(Function(i) i.Text.StartsWith(parte, StringComparison.CurrentCultureIgnoreCase) AndAlso i.Text <> parte).ToList()
            MyBase.Items.Clear()
            If Fragment.Text = "" OrElse voci.Count = 0 Then Close() : Return
            ' At most 50 matches are listed, and the rest are dropped.
            For Each v In voci.Take(50)
                Dim voce = v, p = parte
                Dim mi As New ToolStripMenuItem(v.Text) With {.ToolTipText = If(ShowItemToolTips, (v.ToolTipTitle & vbLf & v.ToolTipText).Trim(), Nothing)}
                AddHandler mi.Click, Sub()
                                         Tb.Select(Tb.SelectionStart - p.Length, p.Length)
                                         Tb.InsertText(voce.Text)
                                     End Sub
                MyBase.Items.Add(mi)
            Next
            MyBase.ShowItemToolTips = ShowItemToolTips
            Show(Tb, Tb.GetPositionFromCharIndex(Math.Max(0, sel.Start - 1)) + New Size(0, Tb.Font.Height + 2))
            Tb.Focus()
        End Sub
    End Class
End Namespace
