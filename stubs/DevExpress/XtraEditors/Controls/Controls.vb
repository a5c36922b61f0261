' Stand-in for DevExpress (can't be had here): the editors' small types (enums, editor buttons,
' list items, event arguments, masks, format rules). Covers only what Zenrerex calls; written from its callers.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Globalization

Namespace DevExpress.XtraEditors.Controls

    Public Enum TextEditStyles
        Standard = 0
        DisableTextEditor = 1
        HideTextEditor = 2
    End Enum

    Public Enum ButtonPredefines
        Glyph = 0
        Close = 1
        Left = 2
        Up = 3
        Down = 4
        Ellipsis = 5
        Combo = 6
        Plus = 7
        Redo = 8
        Delete = 9
        OK = 10
    End Enum

    Public Enum FilterButtonShowMode
        [Default] = 0
        Button = 1
        SmartTag = 2
    End Enum

    Public Enum EditValueChangedFiringMode
        [Default] = 0
        Buffered = 1
    End Enum

    Public Enum BestFitMode
        None = 0
        BestFit = 1
        BestFitResizePopup = 2
    End Enum

    ''' <summary>A button beside an editor's text; the editor raises ButtonPressed/ButtonClick with it.</summary>
    Public Class EditorButton
        Friend Elenco As EditorButtonCollection
        Private _Visible As Boolean = True
        Private _Enabled As Boolean = True
        Private _Image As Image
        Private _Caption As String = ""
        Private _Kind As ButtonPredefines = ButtonPredefines.Ellipsis
        Public Property Tag As Object
        Public Property Width As Integer = -1
        Public Property IsLeft As Boolean
        Public Property ToolTip As String = ""

        Public Sub New()
        End Sub
        Public Sub New(kind As ButtonPredefines)
            _Kind = kind
        End Sub
        ''' <summary>
        ''' The imageLocation, shortcut, all four appearance objects, superTip and
        ''' enableImageTransparency arguments are ignored in this stub, while DevExpress applies
        ''' them to the button.
        ''' </summary>
        Public Sub New(kind As ButtonPredefines, caption As String, width As Integer, enabled As Boolean, visible As Boolean,
                       isLeft As Boolean, imageLocation As DevExpress.XtraEditors.ImageLocation, image As Image,
                       shortcut As DevExpress.Utils.KeyShortcut, appearance As DevExpress.Utils.AppearanceObject,
                       appearanceHovered As DevExpress.Utils.AppearanceObject, appearancePressed As DevExpress.Utils.AppearanceObject,
                       appearanceDisabled As DevExpress.Utils.AppearanceObject, toolTip As String, tag As Object,
                       superTip As DevExpress.Utils.SuperToolTip, enableImageTransparency As Boolean)
            _Kind = kind : _Caption = If(caption, "") : Me.Width = width : _Enabled = enabled : _Visible = visible
            Me.IsLeft = isLeft : _Image = image : Me.ToolTip = If(toolTip, "") : Me.Tag = tag
        End Sub

        Private Sub Cambiato()
            If Elenco IsNot Nothing Then Elenco.Cambiato()
        End Sub
        Public Property Kind As ButtonPredefines
            Get
                Return _Kind
            End Get
            Set(value As ButtonPredefines)
                _Kind = value : Cambiato()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _Visible
            End Get
            Set(value As Boolean)
                _Visible = value : Cambiato()
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return _Enabled
            End Get
            Set(value As Boolean)
                _Enabled = value : Cambiato()
            End Set
        End Property
        Public Property Image As Image
            Get
                Return _Image
            End Get
            Set(value As Image)
                _Image = value : Cambiato()
            End Set
        End Property
        Public Property Caption As String
            Get
                Return _Caption
            End Get
            Set(value As String)
                _Caption = If(value, "") : Cambiato()
            End Set
        End Property
        ''' <summary>Position in the editor's Buttons.</summary>
        Public ReadOnly Property Index As Integer
            Get
                Return If(Elenco Is Nothing, -1, Elenco.IndexOf(Me))
            End Get
        End Property

        ''' <summary>The text shown on the button when it has no image (arrows are drawn: Freccia).</summary>
        Friend Function Simbolo() As String
            If _Caption <> "" Then Return _Caption
            Select Case _Kind
                Case ButtonPredefines.Close, ButtonPredefines.Delete : Return "×"
                Case ButtonPredefines.Plus : Return "+"
                Case ButtonPredefines.Redo : Return "↻"
                Case ButtonPredefines.OK : Return "✓"
                Case ButtonPredefines.Ellipsis : Return "…"
                Case Else : Return ""
            End Select
        End Function

        ''' <summary>Draws the arrow of an arrow kind (Combo, Down, Up, Left) without caption or image.</summary>
        Friend Sub Freccia(g As Graphics, r As Rectangle, colore As Color)
            If _Caption <> "" OrElse _Image IsNot Nothing Then Return
            Dim cx As Integer = r.X + r.Width \ 2, cy As Integer = r.Y + r.Height \ 2
            Dim p As Point()
            Select Case _Kind
                Case ButtonPredefines.Combo, ButtonPredefines.Down : p = {New Point(cx - 4, cy - 2), New Point(cx + 4, cy - 2), New Point(cx, cy + 2)}
                Case ButtonPredefines.Up : p = {New Point(cx - 4, cy + 2), New Point(cx + 4, cy + 2), New Point(cx, cy - 2)}
                Case ButtonPredefines.Left : p = {New Point(cx + 2, cy - 4), New Point(cx + 2, cy + 4), New Point(cx - 2, cy)}
                Case Else : Return
            End Select
            Using b As New SolidBrush(colore)
                g.FillPolygon(b, p)
            End Using
        End Sub
    End Class

    Public Class EditorButtonCollection
        Inherits Collection(Of EditorButton)
        Friend Event Modificata As EventHandler
        Friend Sub Cambiato()
            RaiseEvent Modificata(Me, EventArgs.Empty)
        End Sub
        ''' <summary>The button a new ButtonEdit starts with; designer code's AddRange replaces it.</summary>
        Friend Predefinito As EditorButton
        Public Sub AddRange(bottoni As EditorButton())
            If Count = 1 AndAlso Item(0) Is Predefinito Then Clear()
            For Each b In bottoni
                Add(b)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As EditorButton)
            MyBase.InsertItem(index, item) : item.Elenco = Me : Cambiato()
        End Sub
        Protected Overrides Sub SetItem(index As Integer, item As EditorButton)
            MyBase.SetItem(index, item) : item.Elenco = Me : Cambiato()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index) : Cambiato()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems() : Cambiato()
        End Sub
    End Class

    Public Class ButtonPressedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Button As EditorButton
        Public Sub New(button As EditorButton)
            Me.Button = button
        End Sub
    End Class

    Public Delegate Sub ButtonPressedEventHandler(sender As Object, e As ButtonPressedEventArgs)

    ''' <summary>Raised before an editor's value changes; Cancel keeps the old value.</summary>
    Public Class ChangingEventArgs
        Inherits CancelEventArgs
        Public ReadOnly Property OldValue As Object
        Public Property NewValue As Object
        Public Sub New(oldValue As Object, newValue As Object)
            Me.OldValue = oldValue : Me.NewValue = newValue
        End Sub
    End Class

    Public Delegate Sub ChangingEventHandler(sender As Object, e As ChangingEventArgs)

    ''' <summary>Items of a combo box (any objects; the text shown is their ToString).</summary>
    Public Class ComboBoxItemCollection
        Inherits Collection(Of Object)
        Friend Event Modificata As EventHandler
        Public Sub AddRange(elementi As Object())
            For Each o In elementi
                Add(o)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As Object)
            MyBase.InsertItem(index, item) : RaiseEvent Modificata(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub SetItem(index As Integer, item As Object)
            MyBase.SetItem(index, item) : RaiseEvent Modificata(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index) : RaiseEvent Modificata(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems() : RaiseEvent Modificata(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class ImageComboBoxItem
        Public Property Description As String = ""
        Public Property Value As Object
        Public Property ImageIndex As Integer = -1
        Public Sub New()
        End Sub
        Public Overrides Function ToString() As String
            Return If(Description <> "", Description, If(Value Is Nothing, "", Value.ToString()))
        End Function
    End Class

    Public Class ImageComboBoxItemCollection
        Inherits Collection(Of ImageComboBoxItem)
        Friend Event Modificata As EventHandler
        Protected Overrides Sub InsertItem(index As Integer, item As ImageComboBoxItem)
            MyBase.InsertItem(index, item) : RaiseEvent Modificata(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index) : RaiseEvent Modificata(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems() : RaiseEvent Modificata(Me, EventArgs.Empty)
        End Sub
        ''' <summary>The item whose Value equals the given value (compared as text too), or Nothing.</summary>
        Public Function GetItem(valore As Object) As ImageComboBoxItem
            For Each i In Me
                If Object.Equals(i.Value, valore) OrElse (i.Value IsNot Nothing AndAlso valore IsNot Nothing AndAlso i.Value.ToString() = valore.ToString()) Then Return i
            Next
            Return Nothing
        End Function
    End Class

    Public Class CheckedListBoxItem
        Public Property Value As Object
        Public Property Description As String = ""
        Public Property CheckState As CheckState
        Public Sub New(valore As Object)
            Value = valore
        End Sub
        Public Overrides Function ToString() As String
            Return If(Description <> "", Description, If(Value Is Nothing, "", Value.ToString()))
        End Function
    End Class

    Public Class CheckedListBoxItemCollection
        Inherits Collection(Of CheckedListBoxItem)
        Public Overloads Sub Add(valore As Object)
            MyBase.Add(If(TryCast(valore, CheckedListBoxItem), New CheckedListBoxItem(valore)))
        End Sub
    End Class

    ''' <summary>A column of a LookUpEdit's list.</summary>
    Public Class LookUpColumnInfo
        Public Property FieldName As String
        Public Property Caption As String
        Public Property Width As Integer
        Public Sub New(fieldName As String, caption As String)
            Me.New(fieldName, 0, caption)
        End Sub
        Public Sub New(fieldName As String, width As Integer, caption As String)
            Me.FieldName = fieldName : Me.Width = width : Me.Caption = caption
        End Sub
    End Class

    Public Class LookUpColumnInfoCollection
        Inherits Collection(Of LookUpColumnInfo)
        Public Sub AddRange(colonne As LookUpColumnInfo())
            For Each c In colonne
                Add(c)
            Next
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Mask

    ''' <summary>
    ''' This stub has only three mask kinds; DevExpress also has regular-expression, simple and
    ''' other mask types.
    ''' </summary>
    Public Enum MaskType
        None = 0
        DateTime = 1
        Numeric = 2
    End Enum

    ''' <summary>An editor's input mask: numbers and dates are kept as values and shown with EditMask.</summary>
    Public Class MaskProperties
        Friend Event Cambiato As EventHandler
        Private _EditMask As String = ""
        Private _MaskType As MaskType
        Private _Culture As IFormatProvider
        Private _UseMaskAsDisplayFormat As Boolean
        Private Sub Notifica()
            RaiseEvent Cambiato(Me, EventArgs.Empty)
        End Sub
        Public Property EditMask As String
            Get
                Return _EditMask
            End Get
            Set(value As String)
                _EditMask = If(value, "") : Notifica()
            End Set
        End Property
        Public Property MaskType As MaskType
            Get
                Return _MaskType
            End Get
            Set(value As MaskType)
                _MaskType = value : Notifica()
            End Set
        End Property
        Public Property Culture As IFormatProvider
            Get
                Return If(_Culture, CultureInfo.CurrentCulture)
            End Get
            Set(value As IFormatProvider)
                _Culture = value : Notifica()
            End Set
        End Property
        Public Property UseMaskAsDisplayFormat As Boolean
            Get
                Return _UseMaskAsDisplayFormat
            End Get
            Set(value As Boolean)
                _UseMaskAsDisplayFormat = value : Notifica()
            End Set
        End Property

        ''' <summary>The text that shows a value under this mask.</summary>
        Public Function Formatta(valore As Object) As String
            If valore Is Nothing OrElse IsDBNull(valore) Then Return ""
            Try
                Select Case _MaskType
                    Case MaskType.Numeric
                        If IsNumeric(valore) Then
                            Dim d As Decimal = Convert.ToDecimal(valore, Culture)
                            If _EditMask = "" Then Return d.ToString(Culture)
                            Dim m As String = _EditMask
                            If "dDxX".Contains(m.Substring(0, 1)) Then m = "f0"
                            Return d.ToString(m, Culture)
                        End If
                    Case MaskType.DateTime
                        If TypeOf valore Is Date Then Return CDate(valore).ToString(If(_EditMask = "", "d", _EditMask), Culture)
                End Select
            Catch ex As FormatException
            End Try
            Return valore.ToString()
        End Function

        ''' <summary>The value a typed text stands for (Nothing when it is empty or not valid).</summary>
        Public Function Interpreta(testo As String) As Object
            Select Case _MaskType
                Case MaskType.Numeric
                    Dim t As String = If(testo, "").Trim()
                    If t = "" Then Return Nothing
                    Dim d As Decimal
                    Dim nf As NumberFormatInfo = NumberFormatInfo.GetInstance(Culture)
                    t = t.Replace(nf.CurrencySymbol, "").Replace(nf.PercentSymbol, "").Trim()
                    If Decimal.TryParse(t, NumberStyles.Any, Culture, d) Then Return d
                    Return Nothing
                Case MaskType.DateTime
                    Dim d As Date
                    If _EditMask <> "" AndAlso Date.TryParseExact(testo, _EditMask, Culture, DateTimeStyles.None, d) Then Return d
                    If Date.TryParse(testo, Culture, DateTimeStyles.None, d) Then Return d
                    Return Nothing
                Case Else
                    Return testo
            End Select
        End Function

        ''' <summary>True when the typed character can belong to a value of this mask.</summary>
        Friend Function Accetta(c As Char) As Boolean
            If _MaskType <> MaskType.Numeric OrElse Char.IsControl(c) OrElse Char.IsDigit(c) Then Return True
            Dim nf As NumberFormatInfo = NumberFormatInfo.GetInstance(Culture)
            Return c = "-"c OrElse nf.NumberDecimalSeparator.Contains(c) OrElse nf.NumberGroupSeparator.Contains(c) OrElse c = "."c OrElse c = ","c
        End Function
    End Class

End Namespace

Namespace DevExpress.XtraEditors

    Public Enum FormatCondition
        None = 0
        Equal = 1
        NotEqual = 2
        Greater = 3
        LessOrEqual = 4
        Less = 5
        GreaterOrEqual = 6
        Between = 7
        NotBetween = 8
    End Enum

    ''' <summary>A format rule on values: when Condition holds for a cell value, Appearance is used.</summary>
    Public Class FormatConditionRuleValue
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject
        Public Property Condition As FormatCondition
        Public Property Value1 As Object
        Public Property Value2 As Object

        ''' <summary>True when the condition holds for the value (numbers, dates or text are compared).</summary>
        Public Function Soddisfatta(valore As Object) As Boolean
            If Condition = FormatCondition.None Then Return False
            Dim c1 As Integer = Confronta(valore, Value1)
            Select Case Condition
                Case FormatCondition.Equal : Return c1 = 0
                Case FormatCondition.NotEqual : Return c1 <> 0
                Case FormatCondition.Greater : Return c1 > 0
                Case FormatCondition.GreaterOrEqual : Return c1 >= 0
                Case FormatCondition.Less : Return c1 < 0
                Case FormatCondition.LessOrEqual : Return c1 <= 0
                Case Else
                    Dim dentro As Boolean = c1 >= 0 AndAlso Confronta(valore, Value2) <= 0
                    Return If(Condition = FormatCondition.Between, dentro, Not dentro)
            End Select
        End Function

        Private Shared Function Confronta(a As Object, b As Object) As Integer
            Dim sa As String = If(a Is Nothing OrElse IsDBNull(a), "", a.ToString())
            Dim sb As String = If(b Is Nothing OrElse IsDBNull(b), "", b.ToString())
            If sa <> "" AndAlso sb <> "" Then
                If IsNumeric(a) AndAlso IsNumeric(b) Then Return CDec(a).CompareTo(CDec(b))
                If (TypeOf a Is Date OrElse TypeOf b Is Date) AndAlso IsDate(a) AndAlso IsDate(b) Then Return CDate(a).CompareTo(CDate(b))
            End If
            Return String.Compare(sa, sb, StringComparison.CurrentCulture)
        End Function
    End Class

End Namespace
