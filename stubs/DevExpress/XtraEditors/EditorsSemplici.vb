' Stand-in for DevExpress (can't be had here): simple editors (check, picture, radio group,
' colour, date, calendar, hyperlink) and their repository items. Covers only what Zenrerex calls; built
' on Windows Forms controls. Each editor's Properties is its RepositoryItem and raises EditValueChanged.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors.Controls

    Public Enum StyleIndeterminate
        Grayed = 0
        Unchecked = 1
        Inactive = 2
    End Enum

    Public Enum PictureSizeMode
        Clip = 0
        Stretch = 1
        Zoom = 2
        Squeeze = 3
        StretchHorizontal = 4
        StretchVertical = 5
    End Enum

    Public Enum PictureStoreMode
        [Default] = 0
        [Object] = 1
        ByteArray = 2
        Image = 3
    End Enum

    Public Enum CameraMenuItemVisibility
        Auto = 0
        Always = 1
        Never = 2
    End Enum

    ''' <summary>One choice of a RadioGroup.</summary>
    Public Class RadioGroupItem
        Friend Event Cambiato As EventHandler
        Private _Description As String = ""
        Private _Enabled As Boolean = True
        Public Property Value As Object
        Public Property Tag As Object
        Public Sub New()
        End Sub
        Public Sub New(value As Object, description As String)
            Me.Value = value : _Description = description
        End Sub
        Public Property Description As String
            Get
                Return _Description
            End Get
            Set(v As String)
                _Description = v : RaiseEvent Cambiato(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return _Enabled
            End Get
            Set(v As Boolean)
                _Enabled = v : RaiseEvent Cambiato(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    Public Class RadioGroupItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of RadioGroupItem)
        Friend Event Cambiato As EventHandler
        Public Sub AddRange(voci As RadioGroupItem())
            For Each v In voci
                Add(v)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As RadioGroupItem)
            MyBase.InsertItem(index, item)
            AddHandler item.Cambiato, Sub(s, e) RaiseEvent Cambiato(Me, e)
            RaiseEvent Cambiato(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index) : RaiseEvent Cambiato(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems() : RaiseEvent Cambiato(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>A MonthCalendar whose EditValue is the selected date.</summary>
    Public Class CalendarControl
        Inherits MonthCalendar
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property CalendarTimeProperties As New RepositoryItemTimeEdit
        Public Property CalendarTimeEditing As DefaultBoolean = DefaultBoolean.Default
        Public Property CalendarDateEditing As Boolean = True
        Public Event TodayClick As EventHandler

        Public Sub New()
            MaxSelectionCount = 1
        End Sub

        Public Property EditValue As Object
            Get
                Return SelectionStart
            End Get
            Set(value As Object)
                If value Is Nothing OrElse IsDBNull(value) OrElse Not IsDate(value) Then Return
                SetDate(CDate(value))
            End Set
        End Property

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If ShowToday AndAlso e.Y > Height - 2 * Font.Height AndAlso SelectionStart.Date = TodayDate.Date Then RaiseEvent TodayClick(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    Public Class RepositoryItemCheckEdit
        Inherits RepositoryItem
        Public Property NullStyle As DevExpress.XtraEditors.Controls.StyleIndeterminate
        Public Property ValueChecked As Object = True
        Public Property ValueUnchecked As Object = False
        Public ReadOnly Property DisplayFormat As New FormatInfo
        Public ReadOnly Property EditFormat As New FormatInfo
        Public Event CheckedChanged As EventHandler
        Public Event CheckStateChanged As EventHandler
        Private _Caption As String = ""
        Public Property Caption As String
            Get
                Return _Caption
            End Get
            Set(value As String)
                _Caption = value
                If OwnerEdit IsNot Nothing Then OwnerEdit.Text = value
            End Set
        End Property
        Public Sub RaiseCheckedChanged(sender As Object, e As EventArgs)
            RaiseEvent CheckedChanged(sender, e) : RaiseEvent CheckStateChanged(sender, e)
        End Sub
        ''' <summary>True when the value is the checked one.</summary>
        Public Function Spuntato(valore As Object) As Boolean
            ' A Nothing or DBNull value always reads as unchecked here, whatever NullStyle says;
            ' DevExpress shows a null value in the indeterminate state drawn as NullStyle chooses.
            If valore Is Nothing OrElse IsDBNull(valore) Then Return False
            If ValueChecked IsNot Nothing AndAlso valore.ToString() = ValueChecked.ToString() Then Return True
            If TypeOf valore Is Boolean Then Return CBool(valore)
            Return False
        End Function
        Public Overrides Function CreaEditor() As Control
            Dim c As New DevExpress.XtraEditors.CheckEdit(Me) With {.Enabled = Not [ReadOnly], .CheckAlign = ContentAlignment.MiddleCenter}
            AddHandler c.DoubleClick, AddressOf RaiseDoubleClick
            Return c
        End Function
    End Class

    Public Class RepositoryItemPictureEdit
        Inherits RepositoryItem
        Friend Event Cambiato As EventHandler
        Private _SizeMode As DevExpress.XtraEditors.Controls.PictureSizeMode
        ''' <summary>
        ''' ShowMenu is only stored in this stub, so no context menu ever appears; DevExpress
        ''' PictureEdit shows its cut, copy, paste, load and save menu while ShowMenu is True.
        ''' </summary>
        Public Property ShowMenu As Boolean = True
        Public Property CustomHeight As Integer
        Public Property PictureStoreMode As DevExpress.XtraEditors.Controls.PictureStoreMode
        Public Property ShowCameraMenuItem As DevExpress.XtraEditors.Controls.CameraMenuItemVisibility
        Public ReadOnly Property ContextButtons As New ContextItemCollection
        Public ReadOnly Property ContextButtonOptions As New ContextButtonOptions
        Public Property SizeMode As DevExpress.XtraEditors.Controls.PictureSizeMode
            Get
                Return _SizeMode
            End Get
            Set(value As DevExpress.XtraEditors.Controls.PictureSizeMode)
                _SizeMode = value : RaiseEvent Cambiato(Me, EventArgs.Empty)
            End Set
        End Property
        Friend ReadOnly Property ModoImmagine As PictureBoxSizeMode
            Get
                Select Case _SizeMode
                    Case DevExpress.XtraEditors.Controls.PictureSizeMode.Clip : Return PictureBoxSizeMode.Normal
                    ' In DevExpress, Squeeze shows an image that fits at its own size and shrinks
                    ' only a larger one; here it maps to Zoom, which also enlarges small images.
                    Case DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom, DevExpress.XtraEditors.Controls.PictureSizeMode.Squeeze : Return PictureBoxSizeMode.Zoom
                    ' StretchHorizontal and StretchVertical stretch in both directions in this
                    ' stub, unlike DevExpress, which stretches along the one named axis only.
                    Case Else : Return PictureBoxSizeMode.StretchImage
                End Select
            End Get
        End Property
        Public Overrides Function CreaEditor() As Control
            Dim p As New PictureBox With {.SizeMode = ModoImmagine}
            AddHandler p.Click, AddressOf RaiseClick
            AddHandler p.DoubleClick, AddressOf RaiseDoubleClick
            Return p
        End Function
    End Class

    Public Class RepositoryItemRadioGroup
        Inherits RepositoryItem
        Public ReadOnly Property Items As New DevExpress.XtraEditors.Controls.RadioGroupItemCollection
    End Class

    Public Class RepositoryItemHyperLinkEdit
        Inherits RepositoryItemButtonEdit
        Public Overrides Function CreaEditor() As Control
            Return New DevExpress.XtraEditors.HyperLinkEdit(Me)
        End Function
    End Class

    Public Class RepositoryItemColorEdit
        Inherits RepositoryItemButtonEdit
        Public Property StoreColorAsInteger As Boolean
        ''' <summary>
        ''' ShowSystemColors has no effect in this stub, because the ColorDialog offers no
        ''' system-colour list; the DevExpress colour popup shows a System tab when this is True.
        ''' </summary>
        Public Property ShowSystemColors As Boolean = True
        Public Overrides Function CreaEditor() As Control
            Return New DevExpress.XtraEditors.ColorEdit(Me)
        End Function
    End Class

    Public Class RepositoryItemColorPickEdit
        Inherits RepositoryItemColorEdit
    End Class

    Public Class RepositoryItemTimeEdit
        Inherits RepositoryItemButtonEdit
        Public Overrides Function CreaEditor() As Control
            Return New DateTimePicker With {.Format = DateTimePickerFormat.Time, .ShowUpDown = True}
        End Function
    End Class

    Public Class RepositoryItemDateEdit
        Inherits RepositoryItemButtonEdit
        Public ReadOnly Property CalendarTimeProperties As New RepositoryItemTimeEdit
        Public Overrides Function CreaEditor() As Control
            Return New DevExpress.XtraEditors.DateEdit(Me)
        End Function
    End Class

End Namespace

Namespace DevExpress.XtraEditors

    ''' <summary>A CheckBox whose EditValue is Properties.ValueChecked/ValueUnchecked.</summary>
    Public Class CheckEdit
        Inherits CheckBox
        Public ReadOnly Property Properties As RepositoryItemCheckEdit
        ''' <summary>True while a grid cell's editor is given the value it opens with (no change to report).</summary>
        Friend Muto As Boolean
        Public Event EditValueChanged As EventHandler
        Public Property BorderStyle As Controls.BorderStyles
            Get
                Return Properties.BorderStyle
            End Get
            Set(value As Controls.BorderStyles)
                Properties.BorderStyle = value
            End Set
        End Property

        Public Sub New()
            Me.New(New RepositoryItemCheckEdit)
            AddHandler Properties.Appearance.Changed, Sub() Properties.Appearance.ApplicaA(Me)
        End Sub
        ''' <summary>The editor of a grid cell, with the column's settings.</summary>
        Friend Sub New(p As RepositoryItemCheckEdit)
            Properties = p : p.OwnerEdit = Me
        End Sub

        Public Property EditValue As Object
            Get
                ' The value read back is always ValueChecked or ValueUnchecked in this stub, never
                ' Nothing, unlike DevExpress CheckEdit, which can also hold a null or grayed
                ' value.
                Return If(Checked, Properties.ValueChecked, Properties.ValueUnchecked)
            End Get
            Set(value As Object)
                Checked = Properties.Spuntato(value)
            End Set
        End Property

        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            MyBase.OnCheckedChanged(e)
            If Muto Then Return
            Properties.RaiseCheckedChanged(Me, e)
            Properties.RaiseEditValueChanged(Me, e)
            RaiseEvent EditValueChanged(Me, e)
        End Sub
    End Class

    ''' <summary>A PictureBox; Properties.ContextButtons appear as small buttons raising ContextButtonClick.</summary>
    Public Class PictureEdit
        Inherits PictureBox
        Public ReadOnly Property Properties As New RepositoryItemPictureEdit
        Public Event ContextButtonClick(sender As Object, e As ContextItemClickEventArgs)
        Private ReadOnly _Bottoni As New FlowLayoutPanel With {.AutoSize = True, .BackColor = Color.Transparent, .FlowDirection = FlowDirection.RightToLeft, .WrapContents = False}

        Public Sub New()
            Properties.OwnerEdit = Me
            Controls.Add(_Bottoni)
            AddHandler Properties.Appearance.Changed, Sub() Properties.Appearance.ApplicaA(Me)
            AddHandler Properties.Cambiato, Sub() SizeMode = Properties.ModoImmagine
            AddHandler Properties.ContextButtons.Cambiato, Sub() CreaBottoni()
            SizeMode = Properties.ModoImmagine
        End Sub

        Private Sub CreaBottoni()
            _Bottoni.Controls.Clear()
            For Each voce In Properties.ContextButtons
                If voce.Visibility = ContextItemVisibility.Hidden Then Continue For
                Dim b As New Button With {.Image = voce.Glyph, .Size = New Size(Math.Max(voce.Width, 20), 20), .FlatStyle = FlatStyle.Flat, .Tag = voce, .Margin = New Padding(1)}
                b.FlatAppearance.BorderSize = 0
                If voce.Glyph Is Nothing Then b.Text = voce.Name
                AddHandler b.Click, Sub(s, e)
                                        Dim c = CType(s, Control)
                                        RaiseEvent ContextButtonClick(Me, New ContextItemClickEventArgs(CType(c.Tag, ContextItem), c.RectangleToScreen(c.ClientRectangle)))
                                    End Sub
                _Bottoni.Controls.Add(b)
            Next
            PosizionaBottoni()
        End Sub

        Private Sub PosizionaBottoni()
            _Bottoni.Location = New Point(Math.Max(0, ClientSize.Width - _Bottoni.Width - 2), 2)
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e) : PosizionaBottoni()
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e) : Properties.RaiseClick(Me, e)
        End Sub
        Protected Overrides Sub OnDoubleClick(e As EventArgs)
            MyBase.OnDoubleClick(e) : Properties.RaiseDoubleClick(Me, e)
        End Sub
        Protected Overrides Sub OnPaint(pe As PaintEventArgs)
            MyBase.OnPaint(pe)
            If Image Is Nothing AndAlso Properties.NullText <> "" Then TextRenderer.DrawText(pe.Graphics, Properties.NullText, Font, ClientRectangle, SystemColors.GrayText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        End Sub
    End Class

    ''' <summary>A column of RadioButtons, one per Properties.Items; EditValue is the chosen item's Value.</summary>
    Public Class RadioGroup
        Inherits Panel
        Public ReadOnly Property Properties As New RepositoryItemRadioGroup
        Public Event EditValueChanged As EventHandler
        Public Event SelectedIndexChanged As EventHandler
        Private _SelectedIndex As Integer = -1
        Private ReadOnly _Bottoni As New List(Of RadioButton)

        Public Sub New()
            Properties.OwnerEdit = Me
            AddHandler Properties.Items.Cambiato, Sub() CreaBottoni()
            AddHandler Properties.Appearance.Changed, Sub() Properties.Appearance.ApplicaA(Me)
        End Sub

        Private Sub CreaBottoni()
            SuspendLayout()
            For Each b In _Bottoni
                Controls.Remove(b) : b.Dispose()
            Next
            _Bottoni.Clear()
            For i As Integer = 0 To Properties.Items.Count - 1
                Dim b As New RadioButton With {.Text = Properties.Items(i).Description, .Enabled = Properties.Items(i).Enabled, .Tag = i, .AutoSize = False, .Checked = (i = _SelectedIndex)}
                AddHandler b.CheckedChanged, Sub(s, e)
                                                 If CType(s, RadioButton).Checked Then SelectedIndex = CInt(CType(s, Control).Tag)
                                             End Sub
                _Bottoni.Add(b) : Controls.Add(b)
            Next
            ResumeLayout() : Disponi()
        End Sub

        Private Sub Disponi()
            If _Bottoni.Count = 0 Then Return
            Dim r As Rectangle = DisplayRectangle
            Dim h As Integer = Math.Max(1, r.Height \ _Bottoni.Count)
            For i As Integer = 0 To _Bottoni.Count - 1
                _Bottoni(i).SetBounds(r.X + 2, r.Y + i * h, Math.Max(1, r.Width - 4), h)
            Next
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e) : Disponi()
        End Sub

        Public Property SelectedIndex As Integer
            Get
                Return _SelectedIndex
            End Get
            Set(value As Integer)
                If value < -1 OrElse value >= Properties.Items.Count Then value = -1
                If value = _SelectedIndex Then Return
                _SelectedIndex = value
                For i As Integer = 0 To _Bottoni.Count - 1
                    _Bottoni(i).Checked = (i = value)
                Next
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
                Properties.RaiseEditValueChanged(Me, EventArgs.Empty)
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property EditValue As Object
            Get
                Return If(_SelectedIndex >= 0, Properties.Items(_SelectedIndex).Value, Nothing)
            End Get
            Set(value As Object)
                For i As Integer = 0 To Properties.Items.Count - 1
                    If Object.Equals(Properties.Items(i).Value, value) Then SelectedIndex = i : Return
                Next
                SelectedIndex = -1
            End Set
        End Property
    End Class

    ''' <summary>A colour swatch with a button that opens a ColorDialog; EditValue is a Color (or its ARGB).</summary>
    Public Class ColorEdit
        Inherits Control
        Public ReadOnly Property Properties As RepositoryItemColorEdit
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
        Public Event EditValueChanged As EventHandler
        Private _Colore As Color = Color.Empty
        Private ReadOnly _Bottone As New Button With {.Text = "...", .Dock = DockStyle.Right, .Width = 24}

        Public Sub New()
            Me.New(New RepositoryItemColorEdit)
        End Sub
        Friend Sub New(p As RepositoryItemColorEdit)
            Properties = p
            Properties.OwnerEdit = Me
            SetStyle(ControlStyles.ResizeRedraw, True)
            Controls.Add(_Bottone)
            AddHandler _Bottone.Click, AddressOf Scegli
            AddHandler Properties.Appearance.Changed, Sub() Properties.Appearance.ApplicaA(Me)
        End Sub

        Private Sub Scegli(sender As Object, e As EventArgs)
            If Properties.ReadOnly Then Return
            Using d As New ColorDialog With {.Color = _Colore, .FullOpen = True}
                If d.ShowDialog(FindForm()) = DialogResult.OK Then EditValue = d.Color
            End Using
        End Sub

        Public Property EditValue As Object
            Get
                If Properties.StoreColorAsInteger Then Return _Colore.ToArgb()
                Return _Colore
            End Get
            Set(value As Object)
                Dim c As Color = Color.Empty
                If TypeOf value Is Color Then
                    c = CType(value, Color)
                ElseIf value IsNot Nothing AndAlso Not IsDBNull(value) AndAlso IsNumeric(value) Then
                    c = Color.FromArgb(CInt(value))
                ElseIf TypeOf value Is String AndAlso CStr(value) <> "" Then
                    c = Color.FromName(CStr(value))
                End If
                If c = _Colore Then Return
                _Colore = c : Invalidate()
                Properties.RaiseEditValueChanged(Me, EventArgs.Empty)
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim r As New Rectangle(3, 3, Math.Max(1, Width - _Bottone.Width - 6), Math.Max(1, Height - 6))
            If Not _Colore.IsEmpty Then e.Graphics.FillRectangle(New SolidBrush(_Colore), r)
            e.Graphics.DrawRectangle(Pens.Gray, r)
        End Sub
    End Class

    ''' <summary>A DateTimePicker whose EditValue is the date (Nothing when unchecked).</summary>
    Public Class DateEdit
        Inherits DateTimePicker
        Public ReadOnly Property Properties As RepositoryItemDateEdit
        Public Event EditValueChanged As EventHandler
        Public Sub New()
            Me.New(New RepositoryItemDateEdit)
        End Sub
        Friend Sub New(p As RepositoryItemDateEdit)
            Properties = p : Properties.OwnerEdit = Me
            Format = DateTimePickerFormat.Short
        End Sub
        Public Property EditValue As Object
            Get
                Return Value
            End Get
            Set(v As Object)
                ' Setting Nothing, DBNull or text that is not a date leaves the shown date as it
                ' was in this stub, whereas DevExpress DateEdit clears to an empty value on null.
                If v IsNot Nothing AndAlso Not IsDBNull(v) AndAlso IsDate(v) Then Value = CDate(v)
            End Set
        End Property
        Protected Overrides Sub OnValueChanged(e As EventArgs)
            MyBase.OnValueChanged(e)
            Properties.RaiseEditValueChanged(Me, e) : RaiseEvent EditValueChanged(Me, e)
        End Sub
    End Class

    ''' <summary>A LinkLabel showing the value as a link; a click raises Properties.Click.</summary>
    Public Class HyperLinkEdit
        Inherits LinkLabel
        Public ReadOnly Property Properties As RepositoryItemHyperLinkEdit
        Public Sub New()
            Me.New(New RepositoryItemHyperLinkEdit)
        End Sub
        Friend Sub New(p As RepositoryItemHyperLinkEdit)
            Properties = p : Properties.OwnerEdit = Me
            TextAlign = ContentAlignment.MiddleLeft
        End Sub
        Public Property EditValue As Object
            Get
                Return Text
            End Get
            Set(v As Object)
                Text = If(v Is Nothing OrElse IsDBNull(v), "", v.ToString())
                Properties.RaiseEditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property
        Protected Overrides Sub OnClick(e As EventArgs)
            ' A click here only raises Properties.Click; DevExpress HyperLinkEdit also opens the
            ' link through its OpenLink event unless a handler marks it handled.
            MyBase.OnClick(e) : Properties.RaiseClick(Me, e)
        End Sub
        ' A click handler may close the grid's in-place link (CloseEditor disposes it); the link's
        ' mouse-up that follows must then not repaint it.
        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            If Not IsDisposed Then MyBase.OnMouseUp(e)
        End Sub
    End Class

End Namespace
