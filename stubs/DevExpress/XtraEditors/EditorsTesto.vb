' Stand-in for DevExpress (can't be had here): the text editors (TextEdit, ButtonEdit, MemoEdit,
' ComboBoxEdit, ImageComboBoxEdit, CheckedComboBoxEdit, LookUpEdit, SpinEdit, CalcEdit). Covers only what
' Zenrerex calls; written from its callers. Each is a Control hosting a TextBox, ComboBox or NumericUpDown.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    ''' <summary>A text box whose EditValue (a value: text, number, date) and Text are kept in step.</summary>
    Public Class TextEdit
        Inherits Control

        Private ReadOnly _Prop As RepositoryItemTextEdit
        Protected Friend ReadOnly Casella As Control
        Private _EditValue As Object
        Protected Friend Muto As Boolean
        Private _Sfondo As Color = Color.Empty
        Private ReadOnly _Suggerimento As New System.Windows.Forms.ToolTip
        Private _ToolTip As String = ""

        Public Event EditValueChanged As EventHandler
        Public Event EditValueChanging(sender As Object, e As ChangingEventArgs)

        Public Sub New()
            Me.New(New RepositoryItemTextEdit)
        End Sub
        Protected Friend Sub New(p As RepositoryItemTextEdit)
            _Prop = p : p.OwnerEdit = Me
            SetStyle(ControlStyles.Selectable, False)
            Casella = CreaCasella()
            Casella.Dock = DockStyle.Fill
            Controls.Add(Casella)
            Size = New Size(100, 20)
            AddHandler Casella.TextChanged, AddressOf TestoCasellaCambiato
            AddHandler Casella.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler Casella.KeyUp, Sub(s, e) OnKeyUp(e)
            AddHandler Casella.KeyPress, AddressOf CasellaKeyPress
            AddHandler Casella.Click, Sub(s, e)
                                          OnClick(e) : _Prop.RaiseClick(Me, e)
                                      End Sub
            AddHandler Casella.DoubleClick, Sub(s, e)
                                                OnDoubleClick(e) : _Prop.RaiseDoubleClick(Me, e)
                                            End Sub
            AddHandler Casella.MouseDown, Sub(s, e) OnMouseDown(e)
            AddHandler Casella.GotFocus, Sub(s, e) OnGotFocus(e)
            AddHandler Casella.LostFocus, Sub(s, e) OnLostFocus(e)
            AddHandler Casella.Enter, Sub(s, e) Colora(True)
            AddHandler Casella.Leave, Sub(s, e)
                                          Colora(False) : MostraValore()
                                      End Sub
            _Gestore = Sub(s, e) Aggiorna()
            AddHandler p.Cambiato, _Gestore
            AddHandler p.AppearanceFocused.Changed, _Gestore
        End Sub
        Private ReadOnly _Gestore As EventHandler

        ''' <summary>Stops following Properties (a grid's cell editor shares them with the others).</summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                RemoveHandler _Prop.Cambiato, _Gestore
                RemoveHandler _Prop.AppearanceFocused.Changed, _Gestore
                _Suggerimento.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>The inner control that takes the typing.</summary>
        Protected Overridable Function CreaCasella() As Control
            Return New TextBox With {.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle}
        End Function

        ''' <summary>The border of Properties (set late-bound on any field editor).</summary>
        Public Property BorderStyle As BorderStyles
            Get
                Return _Prop.BorderStyle
            End Get
            Set(value As BorderStyles)
                _Prop.BorderStyle = value
            End Set
        End Property
        Public ReadOnly Property Properties As RepositoryItemTextEdit
            Get
                Return _Prop
            End Get
        End Property
        Public ReadOnly Property LookAndFeel As DevExpress.LookAndFeel.UserLookAndFeel
            Get
                Return _Prop.LookAndFeel
            End Get
        End Property
        Public Property [ReadOnly] As Boolean
            Get
                Return _Prop.ReadOnly
            End Get
            Set(value As Boolean)
                _Prop.ReadOnly = value : Aggiorna()
            End Set
        End Property
        Public Property ToolTip As String
            Get
                Return _ToolTip
            End Get
            Set(value As String)
                _ToolTip = If(value, "") : _Suggerimento.SetToolTip(Casella, _ToolTip)
            End Set
        End Property

        Public Property EditValue As Object
            Get
                Return _EditValue
            End Get
            Set(value As Object)
                ImpostaValore(value, True)
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return If(Casella Is Nothing, MyBase.Text, Casella.Text)
            End Get
            Set(value As String)
                If Casella Is Nothing Then MyBase.Text = value Else Casella.Text = value
            End Set
        End Property

        ''' <summary>
        ''' For a SpinEdit, whose inner control is a NumericUpDown rather than a TextBoxBase or
        ''' ComboBox, this stub returns 0 and ignores any value set here. DevExpress's SpinEdit is a
        ''' TextEdit and keeps a real caret and selection.
        ''' </summary>
        Public Property SelectionStart As Integer
            Get
                If TypeOf Casella Is TextBoxBase Then Return CType(Casella, TextBoxBase).SelectionStart
                If TypeOf Casella Is ComboBox Then Return CType(Casella, ComboBox).SelectionStart
                Return 0
            End Get
            Set(value As Integer)
                If TypeOf Casella Is TextBoxBase Then CType(Casella, TextBoxBase).SelectionStart = value
                If TypeOf Casella Is ComboBox Then CType(Casella, ComboBox).SelectionStart = value
            End Set
        End Property
        Public Property SelectionLength As Integer
            Get
                If TypeOf Casella Is TextBoxBase Then Return CType(Casella, TextBoxBase).SelectionLength
                If TypeOf Casella Is ComboBox Then Return CType(Casella, ComboBox).SelectionLength
                Return 0
            End Get
            Set(value As Integer)
                If TypeOf Casella Is TextBoxBase Then CType(Casella, TextBoxBase).SelectionLength = value
                If TypeOf Casella Is ComboBox Then CType(Casella, ComboBox).SelectionLength = value
            End Set
        End Property
        Public Sub ScrollToCaret()
            If TypeOf Casella Is TextBoxBase Then CType(Casella, TextBoxBase).ScrollToCaret()
        End Sub
        Public Shadows Function Focus() As Boolean
            Return Casella.Focus()
        End Function
        Public Overrides ReadOnly Property Focused As Boolean
            Get
                Return Casella.Focused OrElse MyBase.Focused
            End Get
        End Property

        ''' <summary>Sets the value; shows it when mostra is True (not while the user is typing it).</summary>
        Protected Sub ImpostaValore(valore As Object, mostra As Boolean)
            If Uguali(valore, _EditValue) Then
                If mostra Then MostraValore()
                Return
            End If
            Dim e As New ChangingEventArgs(_EditValue, valore)
            RaiseEvent EditValueChanging(Me, e)
            _Prop.RaiseEditValueChanging(Me, e)
            If e.Cancel Then
                MostraValore() : Return
            End If
            _EditValue = e.NewValue
            If mostra Then MostraValore()
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            _Prop.RaiseEditValueChanged(Me, EventArgs.Empty)
        End Sub
        Private Shared Function Uguali(a As Object, b As Object) As Boolean
            If a Is Nothing OrElse b Is Nothing Then Return a Is b
            Return a.GetType() Is b.GetType() AndAlso a.Equals(b)
        End Function

        ''' <summary>The value the inner control's text stands for.</summary>
        Protected Overridable Function ValoreDaCasella() As Object
            Return _Prop.ValoreDaTesto(Casella.Text)
        End Function

        ''' <summary>Shows EditValue in the inner control.</summary>
        Protected Overridable Sub MostraValore()
            Dim t As String = _Prop.TestoDaValore(_EditValue)
            If Casella.Text = t Then Return
            Muto = True
            Try
                Casella.Text = t
            Finally
                Muto = False
            End Try
            OnTextChanged(EventArgs.Empty)
        End Sub

        Private Sub TestoCasellaCambiato(sender As Object, e As EventArgs)
            If Muto Then Return
            OnTextChanged(e)
            ImpostaValore(ValoreDaCasella(), False)
        End Sub

        Private Sub CasellaKeyPress(sender As Object, e As KeyPressEventArgs)
            OnKeyPress(e)
            If Not e.Handled AndAlso (TestoBloccato() OrElse Not _Prop.Mask.Accetta(e.KeyChar)) Then e.Handled = True
        End Sub

        ''' <summary>True when the text can't be typed (read-only or a style that disables typing).</summary>
        Protected Overridable Function TestoBloccato() As Boolean
            Return _Prop.ReadOnly
        End Function

        ''' <summary>Shows the settings of Properties (called when they change).</summary>
        Protected Overridable Sub Aggiorna()
            If TypeOf Casella Is TextBox Then
                With CType(Casella, TextBox)
                    ' A MaxLength of 0 or less caps the text at 32767 characters in this stub,
                    ' while in DevExpress a MaxLength of 0 leaves the length unlimited.
                    .MaxLength = If(_Prop.MaxLength > 0, _Prop.MaxLength, 32767)
                    ' With UseSystemPasswordChar set, this stub masks the text with '*' rather
                    ' than the system's password character that DevExpress uses.
                    .PasswordChar = If(_Prop.UseSystemPasswordChar, "*"c, _Prop.PasswordChar)
                    .ReadOnly = TestoBloccato()
                    .BorderStyle = If(_Prop.BorderStyle = BorderStyles.NoBorder, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
                    Select Case _Prop.Appearance.TextOptions.HAlignment
                        Case DevExpress.Utils.HorzAlignment.Far : .TextAlign = HorizontalAlignment.Right
                        Case DevExpress.Utils.HorzAlignment.Center : .TextAlign = HorizontalAlignment.Center
                        Case Else : .TextAlign = If(_Prop.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric, HorizontalAlignment.Right, HorizontalAlignment.Left)
                    End Select
                End With
            End If
            Colora(Casella.Focused)
            If Not Casella.Focused Then MostraValore()
        End Sub

        Private Shared Function Opaco(c As Color) As Color
            Return If(c.A = 255, c, Color.FromArgb(255, c))
        End Function

        ''' <summary>Shows Appearance (AppearanceFocused while focused, AppearanceDisabled when disabled).</summary>
        Protected Sub Colora(fuoco As Boolean)
            If Casella Is Nothing Then Return
            Dim a As DevExpress.Utils.AppearanceObject = _Prop.Appearance
            Dim sfondo As Color = If(_Sfondo.IsEmpty, SystemColors.Window, _Sfondo)
            If a.Options.UseBackColor AndAlso Not a.BackColor.IsEmpty Then sfondo = a.BackColor
            Dim testo As Color = If(a.Options.UseForeColor AndAlso Not a.ForeColor.IsEmpty, a.ForeColor, ForeColor)
            Dim carattere As Font = If(a.Options.UseFont, a.Font, Font)
            If fuoco Then
                Dim f As DevExpress.Utils.AppearanceObject = _Prop.AppearanceFocused
                If f.Options.UseBackColor AndAlso Not f.BackColor.IsEmpty Then sfondo = f.BackColor
                If f.Options.UseForeColor AndAlso Not f.ForeColor.IsEmpty Then testo = f.ForeColor
            ElseIf Not Enabled Then
                Dim d As DevExpress.Utils.AppearanceObject = _Prop.AppearanceDisabled
                If d.Options.UseBackColor AndAlso Not d.BackColor.IsEmpty Then sfondo = d.BackColor
                If d.Options.UseForeColor AndAlso Not d.ForeColor.IsEmpty Then testo = d.ForeColor
                If d.Options.UseFont Then carattere = d.Font
            End If
            Casella.BackColor = Opaco(sfondo)
            Casella.ForeColor = Opaco(testo)
            If Not carattere.Equals(Casella.Font) Then Casella.Font = carattere
        End Sub

        Public Overrides Property BackColor As Color
            Get
                Return If(_Sfondo.IsEmpty, MyBase.BackColor, _Sfondo)
            End Get
            Set(value As Color)
                _Sfondo = value
                Try
                    MyBase.BackColor = value
                Catch ex As ArgumentException
                End Try
                Colora(Focused)
            End Set
        End Property
        Protected Overrides Sub OnForeColorChanged(e As EventArgs)
            MyBase.OnForeColorChanged(e) : Colora(Focused)
        End Sub
        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e) : Colora(Focused)
        End Sub
        Protected Overrides Sub OnEnabledChanged(e As EventArgs)
            MyBase.OnEnabledChanged(e) : Colora(Focused)
        End Sub
        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl() : Aggiorna() : PerformLayout()
        End Sub
    End Class

    ''' <summary>A multi-line TextEdit.</summary>
    Public Class MemoEdit
        Inherits TextEdit
        Public Sub New()
            Me.New(New RepositoryItemMemoEdit)
        End Sub
        Protected Friend Sub New(p As RepositoryItemMemoEdit)
            MyBase.New(p)
        End Sub
        Protected Overrides Function CreaCasella() As Control
            Return New TextBox With {.AutoSize = False, .Multiline = True, .AcceptsReturn = True, .WordWrap = True, .ScrollBars = ScrollBars.Vertical, .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle}
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemMemoEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemMemoEdit)
            End Get
        End Property
        Protected Overrides Sub Aggiorna()
            MyBase.Aggiorna()
            With CType(Casella, TextBox)
                .ScrollBars = Properties.ScrollBars
                .WordWrap = Properties.Appearance.TextOptions.WordWrap <> DevExpress.Utils.WordWrap.NoWrap
            End With
        End Sub
    End Class

    ''' <summary>A TextEdit with a row of buttons (Properties.Buttons) that raise ButtonPressed and ButtonClick.</summary>
    Public Class ButtonEdit
        Inherits TextEdit
        Private _Pulsanti As Panel
        Private _Firma As String
        Public Event ButtonClick As ButtonPressedEventHandler
        Public Event ButtonPressed As ButtonPressedEventHandler

        Public Sub New()
            Me.New(New RepositoryItemButtonEdit)
        End Sub
        Protected Friend Sub New(p As RepositoryItemButtonEdit)
            MyBase.New(p)
            _Pulsanti = New Panel With {.Dock = DockStyle.Right, .Width = 0}
            Controls.Add(_Pulsanti)
            Aggiorna()
        End Sub
        Public Shadows ReadOnly Property Properties As RepositoryItemButtonEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemButtonEdit)
            End Get
        End Property

        ''' <summary>True for editors whose inner control has its own drop-down arrow (no Combo button drawn).</summary>
        Protected Overridable ReadOnly Property ComboProprio As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overrides Function TestoBloccato() As Boolean
            Return MyBase.TestoBloccato() OrElse Properties.TextEditStyle <> TextEditStyles.Standard
        End Function

        Protected Overrides Sub Aggiorna()
            MyBase.Aggiorna()
            If _Pulsanti Is Nothing Then Return
            Dim firma As String = Enabled & "|" & Properties.TextEditStyle & "|" & String.Join("|", Properties.Buttons.Select(Function(b) b.Kind & b.Visible & b.Enabled & b.Caption & b.Width & (b.Image IsNot Nothing)))
            If firma = _Firma Then Return
            _Firma = firma
            _Pulsanti.SuspendLayout()
            For Each c As Control In _Pulsanti.Controls.Cast(Of Control).ToList()
                c.Dispose()
            Next
            Dim larghezza As Integer = 0
            For Each b As EditorButton In Properties.Buttons
                If Not b.Visible OrElse (b.Kind = ButtonPredefines.Combo AndAlso ComboProprio) Then Continue For
                Dim eb As EditorButton = b
                Dim w As Integer = If(b.Width > 0, b.Width, 22)
                Dim c As New Button With {.Dock = DockStyle.Right, .Width = w, .TabStop = False, .Enabled = b.Enabled AndAlso Enabled,
                                          .Image = b.Image, .Text = If(b.Image Is Nothing, b.Simbolo(), ""), .Padding = Padding.Empty,
                                          .FlatStyle = FlatStyle.Flat}
                c.FlatAppearance.BorderColor = SystemColors.ControlDark
                AddHandler c.MouseDown, Sub(s, e) If e.Button = MouseButtons.Left Then PremiBottone(eb)
                AddHandler c.Click, Sub(s, e) CliccaBottone(eb)
                AddHandler c.Paint, Sub(s, e) eb.Freccia(e.Graphics, c.ClientRectangle, If(c.Enabled, c.ForeColor, SystemColors.GrayText))
                _Pulsanti.Controls.Add(c)
                larghezza += w
            Next
            Dim nascosto As Boolean = Properties.TextEditStyle = TextEditStyles.HideTextEditor AndAlso TypeOf Casella Is TextBox
            Casella.Visible = Not nascosto
            _Pulsanti.Dock = If(nascosto, DockStyle.Fill, DockStyle.Right)
            _Pulsanti.Width = larghezza
            _Pulsanti.ResumeLayout()
        End Sub

        ''' <summary>Raises ButtonPressed (mouse down on a button).</summary>
        Protected Friend Overridable Sub PremiBottone(b As EditorButton)
            Dim e As New ButtonPressedEventArgs(b)
            RaiseEvent ButtonPressed(Me, e)
            Properties.RaiseButtonPressed(Me, e)
        End Sub
        ''' <summary>Raises ButtonClick (a button clicked).</summary>
        Protected Friend Overridable Sub CliccaBottone(b As EditorButton)
            Dim e As New ButtonPressedEventArgs(b)
            RaiseEvent ButtonClick(Me, e)
            Properties.RaiseButtonClick(Me, e)
        End Sub
        ''' <summary>The first button of the given kind, if any.</summary>
        Protected Function Bottone(tipo As ButtonPredefines) As EditorButton
            Return Properties.Buttons.FirstOrDefault(Function(b) b.Kind = tipo)
        End Function
        Protected Overrides Sub OnEnabledChanged(e As EventArgs)
            MyBase.OnEnabledChanged(e) : Aggiorna()
        End Sub
    End Class

    ''' <summary>
    ''' Base of the list editors: a ComboBox whose rows are Elementi() and whose EditValue is ValoreDi(row)
    ''' (or the typed text when it matches no row).
    ''' </summary>
    Public MustInherit Class PopupBaseEdit
        Inherits ButtonEdit
        Public Event SelectedIndexChanged As EventHandler
        Public Event SelectedValueChanged As EventHandler

        Protected Friend Sub New(p As RepositoryItemButtonEdit)
            MyBase.New(p)
            Dim cb As ComboBox = Tendina
            AddHandler cb.SelectedIndexChanged, AddressOf SceltaCambiata
            AddHandler cb.DropDown, Sub(s, e)
                                        Dim b As EditorButton = Bottone(ButtonPredefines.Combo)
                                        If b IsNot Nothing Then PremiBottone(b)
                                    End Sub
            AddHandler cb.MouseDown, Sub(s, e)
                                         If TestoBloccato() AndAlso Not Properties.ReadOnly AndAlso Not cb.DroppedDown Then cb.DroppedDown = True
                                     End Sub
        End Sub
        Protected Overrides Function CreaCasella() As Control
            Return New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDown, .IntegralHeight = False, .FlatStyle = FlatStyle.Flat}
        End Function
        Protected ReadOnly Property Tendina As ComboBox
            Get
                Return CType(Casella, ComboBox)
            End Get
        End Property
        Protected Overrides ReadOnly Property ComboProprio As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>The rows listed (shown by their ToString).</summary>
        Protected MustOverride Function Elementi() As IList
        ''' <summary>The EditValue of a row.</summary>
        Protected Overridable Function ValoreDi(indice As Integer) As Object
            Return Elementi()(indice)
        End Function

        ''' <summary>The row whose value is the given one, or -1.</summary>
        Protected Function IndiceDi(valore As Object) As Integer
            If valore Is Nothing OrElse IsDBNull(valore) Then Return -1
            Dim n As Integer = Elementi().Count
            For i As Integer = 0 To n - 1
                Dim v As Object = ValoreDi(i)
                If Object.Equals(v, valore) Then Return i
            Next
            For i As Integer = 0 To n - 1
                Dim v As Object = ValoreDi(i)
                If v IsNot Nothing AndAlso v.ToString() = valore.ToString() Then Return i
            Next
            Return -1
        End Function

        Protected Overrides Function ValoreDaCasella() As Object
            Dim el As IList = Elementi()
            Dim cb As ComboBox = Tendina
            If cb.SelectedIndex >= 0 AndAlso cb.SelectedIndex < el.Count AndAlso cb.Text = cb.GetItemText(cb.Items(cb.SelectedIndex)) Then Return ValoreDi(cb.SelectedIndex)
            For i As Integer = 0 To el.Count - 1
                If el(i) IsNot Nothing AndAlso el(i).ToString() = cb.Text Then Return ValoreDi(i)
            Next
            Return If(cb.Text = "", Nothing, cb.Text)
        End Function

        Protected Overrides Sub MostraValore()
            Dim cb As ComboBox = Tendina
            Dim i As Integer = IndiceDi(EditValue)
            Dim prima As String = cb.Text
            Muto = True
            Try
                If i < cb.Items.Count AndAlso cb.SelectedIndex <> i Then cb.SelectedIndex = i
                If i < 0 Then cb.Text = Properties.TestoDaValore(EditValue)
            Finally
                Muto = False
            End Try
            If cb.Text <> prima Then OnTextChanged(EventArgs.Empty)
        End Sub

        Private Sub SceltaCambiata(sender As Object, e As EventArgs)
            If Muto Then Return
            Dim cb As ComboBox = Tendina
            If cb.SelectedIndex >= 0 AndAlso cb.SelectedIndex < Elementi().Count Then ImpostaValore(ValoreDi(cb.SelectedIndex), False)
            OnSelectedIndexChanged(EventArgs.Empty)
        End Sub
        Protected Overridable Sub OnSelectedIndexChanged(e As EventArgs)
            RaiseEvent SelectedIndexChanged(Me, e)
            RaiseEvent SelectedValueChanged(Me, e)
        End Sub

        Protected Overrides Sub Aggiorna()
            MyBase.Aggiorna()
            Dim cb As ComboBox = Tendina
            cb.Enabled = Not Properties.ReadOnly
            Dim el As IList = Elementi()
            Dim uguali As Boolean = el.Count = cb.Items.Count
            For i As Integer = 0 To el.Count - 1
                If Not uguali Then Exit For
                uguali = cb.Items(i) Is el(i)
            Next
            If uguali Then Return
            Muto = True
            Try
                cb.BeginUpdate()
                cb.Items.Clear()
                For Each o In el
                    cb.Items.Add(If(o, ""))
                Next
                cb.EndUpdate()
            Finally
                Muto = False
            End Try
            MostraValore()
        End Sub

        Public Property SelectedIndex As Integer
            Get
                Return IndiceDi(EditValue)
            End Get
            Set(value As Integer)
                Dim prima As Integer = IndiceDi(EditValue)
                EditValue = If(value >= 0 AndAlso value < Elementi().Count, ValoreDi(value), Nothing)
                If IndiceDi(EditValue) <> prima Then OnSelectedIndexChanged(EventArgs.Empty)
            End Set
        End Property
    End Class

    ''' <summary>A drop-down list of Properties.Items; EditValue is the chosen item (or the typed text).</summary>
    Public Class ComboBoxEdit
        Inherits PopupBaseEdit
        Public Sub New()
            Me.New(New RepositoryItemComboBox)
        End Sub
        Protected Friend Sub New(p As RepositoryItemComboBox)
            MyBase.New(p)
        End Sub
        Public Shadows ReadOnly Property Properties As RepositoryItemComboBox
            Get
                Return CType(MyBase.Properties, RepositoryItemComboBox)
            End Get
        End Property
        Protected Overrides Function Elementi() As IList
            Return Properties.Items
        End Function
        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            Properties.RaiseSelectedIndexChanged(Me, e)
        End Sub
        Public Property SelectedItem As Object
            Get
                Dim i As Integer = SelectedIndex
                Return If(i >= 0, Elementi()(i), Nothing)
            End Get
            Set(value As Object)
                Dim i As Integer = Elementi().IndexOf(value)
                If i >= 0 Then SelectedIndex = i Else EditValue = value
            End Set
        End Property
    End Class

    ''' <summary>A ComboBoxEdit of ImageComboBoxItems: shows Description and the image, EditValue is Value.</summary>
    Public Class ImageComboBoxEdit
        Inherits ComboBoxEdit
        Public Sub New()
            Me.New(New RepositoryItemImageComboBox)
        End Sub
        Protected Friend Sub New(p As RepositoryItemImageComboBox)
            MyBase.New(p)
            Tendina.DrawMode = DrawMode.OwnerDrawFixed
            AddHandler Tendina.DrawItem, AddressOf DisegnaVoce
        End Sub
        Public Shadows ReadOnly Property Properties As RepositoryItemImageComboBox
            Get
                Return CType(MyBase.Properties, RepositoryItemImageComboBox)
            End Get
        End Property
        Protected Overrides Function Elementi() As IList
            Return Properties.Items
        End Function
        Protected Overrides Function ValoreDi(indice As Integer) As Object
            Return Properties.Items(indice).Value
        End Function
        Private Sub DisegnaVoce(sender As Object, e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index < 0 OrElse e.Index >= Properties.Items.Count Then Return
            Dim v As ImageComboBoxItem = Properties.Items(e.Index)
            Dim x As Integer = e.Bounds.X + 2
            Dim img As Image = Properties.Immagine(v)
            If img IsNot Nothing Then
                Dim h As Integer = Math.Min(e.Bounds.Height - 2, 16)
                e.Graphics.DrawImage(img, x, e.Bounds.Y + 1, h, h) : x += h + 4
            End If
            TextRenderer.DrawText(e.Graphics, v.ToString(), e.Font, New Point(x, e.Bounds.Y + 1), e.ForeColor)
        End Sub
    End Class

    ''' <summary>A list of rows from Properties.DataSource: shows DisplayMember (Columns in the list), EditValue is ValueMember.</summary>
    Public Class LookUpEdit
        Inherits PopupBaseEdit
        Private _Oggetti As List(Of Object)
        Private _Righe As List(Of KeyValuePair(Of Object, String))
        Private _Testi As List(Of String)
        Public Sub New()
            Me.New(New RepositoryItemLookUpEdit)
        End Sub
        Protected Friend Sub New(p As RepositoryItemLookUpEdit)
            MyBase.New(p)
            Tendina.DrawMode = DrawMode.OwnerDrawFixed
            AddHandler Tendina.DrawItem, AddressOf DisegnaRiga
        End Sub
        Public Shadows ReadOnly Property Properties As RepositoryItemLookUpEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemLookUpEdit)
            End Get
        End Property
        Protected Overrides Function Elementi() As IList
            Return _Testi
        End Function
        Protected Overrides Function ValoreDi(indice As Integer) As Object
            Return _Righe(indice).Key
        End Function
        ''' <summary>
        ''' Typing is always blocked in this stub's LookUpEdit, whatever TextEditStyle is set. In
        ''' DevExpress, a LookUpEdit with the Standard style lets the user type to search the list.
        ''' </summary>
        Protected Overrides Function TestoBloccato() As Boolean
            Return True
        End Function
        Protected Overrides Function ValoreDaCasella() As Object
            Dim i As Integer = Tendina.SelectedIndex
            Return If(_Righe IsNot Nothing AndAlso i >= 0 AndAlso i < _Righe.Count, _Righe(i).Key, Nothing)
        End Function
        Protected Overrides Sub Aggiorna()
            _Oggetti = Properties.Oggetti()
            _Righe = Properties.Righe()
            Dim testi As List(Of String) = _Righe.Select(Function(r) r.Value).ToList()
            If _Testi Is Nothing OrElse Not testi.SequenceEqual(_Testi) Then _Testi = testi
            Tendina.DropDownWidth = Math.Max(Math.Max(1, Width), Properties.Columns.Sum(Function(c) If(c.Width > 0, c.Width, 100)) + 8)
            MyBase.Aggiorna()
        End Sub
        Protected Overrides Sub MostraValore()
            If _Righe IsNot Nothing Then MyBase.MostraValore()
        End Sub
        Private Sub DisegnaRiga(sender As Object, e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index < 0 OrElse _Oggetti Is Nothing OrElse e.Index >= _Oggetti.Count Then Return
            If Properties.Columns.Count = 0 Then
                TextRenderer.DrawText(e.Graphics, _Testi(e.Index), e.Font, e.Bounds, e.ForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
                Return
            End If
            Dim x As Integer = e.Bounds.X
            For Each c As LookUpColumnInfo In Properties.Columns
                Dim w As Integer = If(c.Width > 0, c.Width, 100)
                Dim t As String = RepositoryItemLookUpEdit.TestoCampo(RepositoryItemLookUpEdit.Campo(_Oggetti(e.Index), c.FieldName))
                TextRenderer.DrawText(e.Graphics, t, e.Font, New Rectangle(x + 2, e.Bounds.Y, w - 4, e.Bounds.Height), e.ForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
                x += w
            Next
        End Sub
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                If _Testi Is Nothing Then Return
                Dim i As Integer = _Testi.IndexOf(value)
                EditValue = If(i >= 0, ValoreDi(i), Nothing)
            End Set
        End Property
        ''' <summary>Reads DataSource again and shows EditValue.</summary>
        Public Sub RefreshEditValue()
            Aggiorna()
        End Sub
    End Class

    ''' <summary>A list of check boxes (Properties.Items) in a drop-down; EditValue is the checked values joined by ", ".</summary>
    Public Class CheckedComboBoxEdit
        Inherits ButtonEdit
        Private _Tendina As ToolStripDropDown
        Public Sub New()
            Me.New(New RepositoryItemCheckedComboBoxEdit)
        End Sub
        Protected Friend Sub New(p As RepositoryItemCheckedComboBoxEdit)
            MyBase.New(p)
            AddHandler Casella.MouseDown, Sub(s, e) If Not Properties.ReadOnly Then Apri()
        End Sub
        Public Shadows ReadOnly Property Properties As RepositoryItemCheckedComboBoxEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemCheckedComboBoxEdit)
            End Get
        End Property
        Protected Overrides Function TestoBloccato() As Boolean
            Return True
        End Function
        Protected Friend Overrides Sub PremiBottone(b As EditorButton)
            MyBase.PremiBottone(b)
            If b.Kind = ButtonPredefines.Combo AndAlso Not Properties.ReadOnly Then Apri()
        End Sub
        Private Function Separatore() As String
            Return Properties.SeparatorChar & " "
        End Function
        Protected Overrides Function ValoreDaCasella() As Object
            Return Casella.Text
        End Function
        Protected Overrides Sub MostraValore()
            Dim scelti As New List(Of String)
            If EditValue IsNot Nothing AndAlso Not IsDBNull(EditValue) Then
                scelti = EditValue.ToString().Split(Properties.SeparatorChar).Select(Function(x) x.Trim()).Where(Function(x) x <> "").ToList()
            End If
            For Each i As CheckedListBoxItem In Properties.Items
                i.CheckState = If(i.Value IsNot Nothing AndAlso scelti.Contains(i.Value.ToString()), CheckState.Checked, CheckState.Unchecked)
            Next
            MyBase.MostraValore()
        End Sub
        Private Sub Apri()
            If _Tendina IsNot Nothing AndAlso _Tendina.Visible Then Return
            Dim lista As New CheckedListBox With {.CheckOnClick = True, .BorderStyle = System.Windows.Forms.BorderStyle.None, .IntegralHeight = False,
                                                  .Width = Math.Max(Width, 120), .Height = Math.Min(300, Math.Max(1, Properties.Items.Count) * 18 + 6)}
            If Properties.AppearanceDropDown.Options.UseFont Then lista.Font = Properties.AppearanceDropDown.Font
            For Each i As CheckedListBoxItem In Properties.Items
                lista.Items.Add(i, i.CheckState = CheckState.Checked)
            Next
            _Tendina = New ToolStripDropDown With {.Padding = Padding.Empty}
            _Tendina.Items.Add(New ToolStripControlHost(lista) With {.Padding = Padding.Empty, .AutoSize = False, .Size = lista.Size})
            AddHandler _Tendina.Closed, Sub(s, e)
                                            Dim scelti As New List(Of String)
                                            For k As Integer = 0 To lista.Items.Count - 1
                                                Dim i As CheckedListBoxItem = CType(lista.Items(k), CheckedListBoxItem)
                                                i.CheckState = If(lista.GetItemChecked(k), CheckState.Checked, CheckState.Unchecked)
                                                If i.CheckState = CheckState.Checked AndAlso i.Value IsNot Nothing Then scelti.Add(i.Value.ToString())
                                            Next
                                            EditValue = String.Join(Separatore(), scelti)
                                        End Sub
            _Tendina.Show(Me, New Point(0, Height))
        End Sub
    End Class

    ''' <summary>A number editor with up/down arrows (a NumericUpDown); EditValue is a Decimal.</summary>
    Public Class SpinEdit
        Inherits ButtonEdit
        Public Sub New()
            Me.New(New RepositoryItemSpinEdit)
        End Sub
        Protected Friend Sub New(p As RepositoryItemSpinEdit)
            MyBase.New(p)
            AddHandler Spin.ValueChanged, Sub(s, e)
                                              If Not Muto Then ImpostaValore(Spin.Value, False)
                                          End Sub
            AddHandler Spin.Enter, Sub(s, e) Spin.Select(0, Spin.Text.Length) ' a number typed takes the place of the one shown
        End Sub
        Protected Overrides Function CreaCasella() As Control
            Return New NumericUpDown With {.Minimum = Decimal.MinValue, .Maximum = Decimal.MaxValue}
        End Function
        Private ReadOnly Property Spin As NumericUpDown
            Get
                Return CType(Casella, NumericUpDown)
            End Get
        End Property
        Public Shadows ReadOnly Property Properties As RepositoryItemSpinEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemSpinEdit)
            End Get
        End Property
        Protected Overrides ReadOnly Property ComboProprio As Boolean
            Get
                Return True
            End Get
        End Property
        Public Property Value As Decimal
            Get
                Return If(IsNumeric(EditValue), CDec(EditValue), 0D)
            End Get
            Set(v As Decimal)
                EditValue = v
            End Set
        End Property
        Protected Overrides Sub Aggiorna()
            MyBase.Aggiorna()
            Dim p As RepositoryItemSpinEdit = Properties
            Spin.Minimum = If(p.MaxValue > p.MinValue, p.MinValue, Decimal.MinValue)
            Spin.Maximum = If(p.MaxValue > p.MinValue, p.MaxValue, Decimal.MaxValue)
            Dim cifre As Integer = 0
            If p.IsFloatValue Then
                Dim m As String = p.Mask.EditMask
                If m.Length > 1 AndAlso "nNfFcC".Contains(m(0)) AndAlso IsNumeric(m.Substring(1)) Then cifre = CInt(m.Substring(1)) Else cifre = 2
            End If
            Spin.DecimalPlaces = Math.Min(cifre, 10)
            Spin.ThousandsSeparator = p.Mask.EditMask.StartsWith("n", StringComparison.OrdinalIgnoreCase)
            ' The up/down step is always 1 in this stub, while DevExpress's SpinEdit takes its
            ' step from Properties.Increment.
            Spin.ReadOnly = p.ReadOnly : Spin.Increment = 1
        End Sub
        Protected Overrides Sub MostraValore()
            Muto = True
            Try
                Spin.Value = Math.Min(Spin.Maximum, Math.Max(Spin.Minimum, Value))
            Finally
                Muto = False
            End Try
        End Sub
    End Class

    ''' <summary>A number editor (TextBox taking digits); EditValue is a Decimal rounded to Properties.Precision.</summary>
    Public Class CalcEdit
        Inherits ButtonEdit
        Public Sub New()
            Me.New(New RepositoryItemCalcEdit)
        End Sub
        Protected Friend Sub New(p As RepositoryItemCalcEdit)
            MyBase.New(p)
        End Sub
        Public Shadows ReadOnly Property Properties As RepositoryItemCalcEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemCalcEdit)
            End Get
        End Property
        ''' <summary>
        ''' Returning True here means no Combo button is drawn, and nothing in this stub opens a
        ''' calculator. DevExpress's CalcEdit has a drop-down button that shows a calculator.
        ''' </summary>
        Protected Overrides ReadOnly Property ComboProprio As Boolean
            Get
                Return True
            End Get
        End Property
        Protected Overrides Function TestoBloccato() As Boolean
            Return Properties.ReadOnly
        End Function
        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If Not (Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar) OrElse "-.,".Contains(e.KeyChar)) Then e.Handled = True
        End Sub
    End Class

End Namespace
