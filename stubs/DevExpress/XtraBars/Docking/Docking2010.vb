' Stand-in for DevExpress XtraBars.Docking2010 (can't be had here): the button panel and the flyout
' dialog, with only what Zenrerex calls. Written from the program's own uses; the panel holds Windows
' Forms buttons and the flyout dialog is a small modal Form.
Imports System.Collections.ObjectModel
Imports DevExpress.XtraEditors.ButtonPanel

Namespace DevExpress.XtraBars.Docking2010

    Public Enum ImageLocation
        [Default] = 0
        AboveText = 1
        BelowText = 2
        BeforeText = 3
        AfterText = 4
    End Enum

    Public Enum ButtonStyle
        PushButton = 0
        CheckButton = 1
    End Enum

    Public Class ButtonEventArgs
        Inherits EventArgs
        Public ReadOnly Property Button As IBaseButton
        Public Sub New(b As IBaseButton)
            Button = b
        End Sub
    End Class

    ''' <summary>A button of a WindowsUIButtonPanel; Tag tells the handler which one was pressed.</summary>
    Public Class WindowsUIButton
        Inherits BaseButton
        Implements IBaseButton

        Private _Caption As String = ""
        Private _Image As Image
        Private _Visible As Boolean = True
        Private _Enabled As Boolean = True
        Private _UseCaption As Boolean = True
        Private _ToolTip As String = ""
        Friend ImageIndex As Integer = -1
        Friend Pannello As WindowsUIButtonPanel

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Only the caption, image, image index, tooltip, use-caption flag, enabled, visible and
        ''' tag are kept; style, checked, image location, width, grouping, side and separator are
        ''' ignored, so a check button never stays pressed.
        ''' </summary>
        Public Sub New(caption As String, image As Image, imageIndex As Integer, imageLocation As ImageLocation, style As ButtonStyle,
                       toolTip As String, useCaption As Boolean, width As Integer, enabled As Boolean, superTip As Object, visible As Boolean,
                       checked As Boolean, useImage As Boolean, appearance As Object, tag As Object, groupIndex As Integer, isLeft As Boolean, isSeparator As Boolean)
            _Caption = caption : _Image = image : Me.ImageIndex = imageIndex : _ToolTip = toolTip : _UseCaption = useCaption
            _Enabled = enabled : _Visible = visible : Me.Tag = tag
        End Sub

        Public Property Caption As String
            Get
                Return _Caption
            End Get
            Set(value As String)
                _Caption = value : Cambiato()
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
        Public Property UseCaption As Boolean
            Get
                Return _UseCaption
            End Get
            Set(value As Boolean)
                _UseCaption = value : Cambiato()
            End Set
        End Property
        Public Property ToolTip As String
            Get
                Return _ToolTip
            End Get
            Set(value As String)
                _ToolTip = value : Cambiato()
            End Set
        End Property

        Private Sub Cambiato()
            If Pannello IsNot Nothing Then Pannello.Ricostruisci()
        End Sub
    End Class

    Public Class WindowsUIButtonCollection
        Inherits Collection(Of IBaseButton)
        Private ReadOnly _Pannello As WindowsUIButtonPanel
        Friend Sub New(p As WindowsUIButtonPanel)
            _Pannello = p
        End Sub
        Public Sub AddRange(bottoni As IBaseButton())
            For Each b In bottoni
                Add(b)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As IBaseButton)
            MyBase.InsertItem(index, item)
            If TypeOf item Is WindowsUIButton Then CType(item, WindowsUIButton).Pannello = _Pannello
            _Pannello.Ricostruisci()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _Pannello.Ricostruisci()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _Pannello.Ricostruisci()
        End Sub
    End Class

    ''' <summary>A row of flat buttons; a click raises ButtonClick with the pressed button.</summary>
    Public Class WindowsUIButtonPanel
        Inherits FlowLayoutPanel

        Public ReadOnly Property Buttons As WindowsUIButtonCollection
        ''' <summary>
        ''' ButtonBackgroundImages is stored and never drawn.
        ''' </summary>
        Public Property ButtonBackgroundImages As Object
        Private _Images As Object
        Private _ContentAlignment As ContentAlignment = ContentAlignment.MiddleCenter
        Private _ButtonInterval As Integer = 4
        Private ReadOnly _Suggerimento As New ToolTip

        Public Event ButtonClick(sender As Object, e As ButtonEventArgs)

        Public Sub New()
            Buttons = New WindowsUIButtonCollection(Me)
            WrapContents = False
        End Sub

        Public Property Images As Object
            Get
                Return _Images
            End Get
            Set(value As Object)
                _Images = value : Ricostruisci()
            End Set
        End Property
        Public Property ContentAlignment As ContentAlignment
            Get
                Return _ContentAlignment
            End Get
            Set(value As ContentAlignment)
                _ContentAlignment = value : Ricostruisci()
            End Set
        End Property
        Public Property ButtonInterval As Integer
            Get
                Return _ButtonInterval
            End Get
            Set(value As Integer)
                _ButtonInterval = value : Ricostruisci()
            End Set
        End Property

        Private Function ImmagineDi(b As WindowsUIButton) As Image
            If b.Image IsNot Nothing OrElse b.ImageIndex < 0 OrElse _Images Is Nothing Then Return b.Image
            Try
                Return _Images.Images(b.ImageIndex)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>Remakes the Windows Forms buttons from Buttons.</summary>
        Friend Sub Ricostruisci()
            SuspendLayout()
            For Each c As Control In Controls.Cast(Of Control).ToList()
                c.Dispose()
            Next
            Controls.Clear()
            ' Only a right-hand alignment has an effect; any other value, the MiddleCenter default
            ' included, lines the buttons up from the left instead of centring them as DevExpress
            ' does.
            Dim destra = _ContentAlignment = ContentAlignment.TopRight OrElse _ContentAlignment = ContentAlignment.MiddleRight OrElse _ContentAlignment = ContentAlignment.BottomRight
            FlowDirection = If(destra, FlowDirection.RightToLeft, FlowDirection.LeftToRight)
            Dim elenco = Buttons.OfType(Of WindowsUIButton).Where(Function(x) x.Visible).ToList()
            If destra Then elenco.Reverse()
            For Each b In elenco
                Dim wb = b
                Dim img = ImmagineDi(b)
                Dim testo = If(b.UseCaption OrElse img Is Nothing, b.Caption, "")
                Dim bt As New Button With {.FlatStyle = FlatStyle.Flat, .Image = img, .Text = testo, .Enabled = b.Enabled, .Tag = b,
                    .TextImageRelation = TextImageRelation.ImageBeforeText, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink,
                    .Margin = New Padding(0, 0, _ButtonInterval, 0), .BackColor = Color.Transparent, .Cursor = Cursors.Hand}
                bt.FlatAppearance.BorderSize = 0
                bt.MinimumSize = New Size(Math.Max(24, If(img Is Nothing, 0, img.Width + 8)), Math.Max(24, Height - Padding.Vertical - 2))
                AddHandler bt.Click, Sub() RaiseEvent ButtonClick(Me, New ButtonEventArgs(wb))
                _Suggerimento.SetToolTip(bt, If(b.ToolTip <> "", b.ToolTip, b.Caption))
                Controls.Add(bt)
            Next
            ResumeLayout()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraBars.Docking2010.Views.WindowsUI

    Public Enum FlyoutCommand
        OK = 0
        Cancel = 1
        Yes = 2
        No = 3
    End Enum

    ''' <summary>What a FlyoutDialog shows: a caption, a description and its command buttons.</summary>
    Public Class FlyoutAction
        Public Property Caption As String = ""
        Public Property Description As String = ""
        Public ReadOnly Property Commands As New List(Of FlyoutCommand)
    End Class

End Namespace

Namespace DevExpress.XtraBars.Docking2010.Customization

    ''' <summary>A modal message over the owner with the action's command buttons.</summary>
    Public NotInheritable Class FlyoutDialog
        Private Sub New()
        End Sub

        Public Shared Function Show(owner As Control, action As Views.WindowsUI.FlyoutAction) As DialogResult
            Dim risultati = {DialogResult.OK, DialogResult.Cancel, DialogResult.Yes, DialogResult.No}
            Using f As New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.CenterParent,
                                      .ShowInTaskbar = False, .Size = New Size(460, 190), .BackColor = Color.White, .KeyPreview = True}
                Dim titolo As New Label With {.Text = action.Caption, .Dock = DockStyle.Top, .Height = 44, .Font = New Font(f.Font.FontFamily, 16),
                                              .Padding = New Padding(16, 8, 16, 0)}
                Dim testo As New Label With {.Text = action.Description, .Dock = DockStyle.Fill, .Padding = New Padding(16, 8, 16, 0)}
                Dim barra As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 44, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(8)}
                Dim comandi = If(action.Commands.Count = 0, New List(Of Views.WindowsUI.FlyoutCommand) From {Views.WindowsUI.FlyoutCommand.OK}, action.Commands)
                For i = comandi.Count - 1 To 0 Step -1
                    Dim b As New Button With {.Text = comandi(i).ToString(), .DialogResult = risultati(comandi(i)), .AutoSize = True}
                    barra.Controls.Add(b)
                    If i = 0 Then f.AcceptButton = b
                Next
                f.Controls.Add(testo) : f.Controls.Add(barra) : f.Controls.Add(titolo)
                ' The dialog is a plain form centred on the owner, and the owner is not dimmed
                ' behind it as it is under a DevExpress flyout.
                AddHandler f.Paint, Sub(s, e) ControlPaint.DrawBorder(e.Graphics, f.ClientRectangle, Color.Gray, ButtonBorderStyle.Solid)
                Dim padre = If(owner Is Nothing, Nothing, owner.FindForm())
                Return If(padre Is Nothing, f.ShowDialog(), f.ShowDialog(padre))
            End Using
        End Function
    End Class

End Namespace
