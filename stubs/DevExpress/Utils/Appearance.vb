' Stand-in for DevExpress (can't be had here): the shared appearance, look-and-feel and option objects,
' with only what Zenrerex calls. Written from the program's own uses; built on Windows Forms.
Imports System.ComponentModel

Namespace DevExpress.Utils

    Public Enum DefaultBoolean
        [True] = 0
        [False] = 1
        [Default] = 2
    End Enum

    Public Enum HorzAlignment
        [Default] = 0
        Near = 1
        Center = 2
        Far = 3
    End Enum

    Public Enum VertAlignment
        [Default] = 0
        Top = 1
        Center = 2
        Bottom = 3
    End Enum

    Public Enum WordWrap
        [Default] = 0
        NoWrap = 1
        Wrap = 2
    End Enum

    Public Enum Trimming
        [Default] = 0
        None = 1
        Character = 2
        Word = 3
        EllipsisCharacter = 4
        EllipsisWord = 5
        EllipsisPath = 6
    End Enum

    ''' <summary>Which values of an AppearanceObject are in force.</summary>
    Public Class AppearanceOptions
        Friend Owner As AppearanceObject
        Private _UseFont, _UseBackColor, _UseForeColor, _UseBorderColor, _UseTextOptions, _UseImage As Boolean
        Public Property UseFont As Boolean
            Get
                Return _UseFont
            End Get
            Set(value As Boolean)
                _UseFont = value : Cambiato()
            End Set
        End Property
        Public Property UseBackColor As Boolean
            Get
                Return _UseBackColor
            End Get
            Set(value As Boolean)
                _UseBackColor = value : Cambiato()
            End Set
        End Property
        Public Property UseForeColor As Boolean
            Get
                Return _UseForeColor
            End Get
            Set(value As Boolean)
                _UseForeColor = value : Cambiato()
            End Set
        End Property
        Public Property UseBorderColor As Boolean
            Get
                Return _UseBorderColor
            End Get
            Set(value As Boolean)
                _UseBorderColor = value : Cambiato()
            End Set
        End Property
        Public Property UseTextOptions As Boolean
            Get
                Return _UseTextOptions
            End Get
            Set(value As Boolean)
                _UseTextOptions = value : Cambiato()
            End Set
        End Property
        Public Property UseImage As Boolean
            Get
                Return _UseImage
            End Get
            Set(value As Boolean)
                _UseImage = value : Cambiato()
            End Set
        End Property
        Private Sub Cambiato()
            If Owner IsNot Nothing Then Owner.OnChanged()
        End Sub
    End Class

    ''' <summary>Text layout of an AppearanceObject.</summary>
    Public Class TextOptions
        Friend Owner As AppearanceObject
        Private _WordWrap As WordWrap
        Private _HAlignment As HorzAlignment
        Private _VAlignment As VertAlignment
        Private _Trimming As Trimming
        Public Property WordWrap As WordWrap
            Get
                Return _WordWrap
            End Get
            Set(value As WordWrap)
                _WordWrap = value : If Owner IsNot Nothing Then Owner.OnChanged()
            End Set
        End Property
        Public Property HAlignment As HorzAlignment
            Get
                Return _HAlignment
            End Get
            Set(value As HorzAlignment)
                _HAlignment = value : If Owner IsNot Nothing Then Owner.OnChanged()
            End Set
        End Property
        Public Property VAlignment As VertAlignment
            Get
                Return _VAlignment
            End Get
            Set(value As VertAlignment)
                _VAlignment = value : If Owner IsNot Nothing Then Owner.OnChanged()
            End Set
        End Property
        Public Property Trimming As Trimming
            Get
                Return _Trimming
            End Get
            Set(value As Trimming)
                _Trimming = value : If Owner IsNot Nothing Then Owner.OnChanged()
            End Set
        End Property

        ''' <summary>The ContentAlignment these options give (for Label/Button based stand-ins).</summary>
        Public Function Allineamento(Optional predefinito As ContentAlignment = ContentAlignment.MiddleLeft) As ContentAlignment
            Dim h As Integer = Array.IndexOf(New HorzAlignment() {HorzAlignment.Near, HorzAlignment.Center, HorzAlignment.Far}, _HAlignment)
            Dim v As Integer = Array.IndexOf(New VertAlignment() {VertAlignment.Top, VertAlignment.Center, VertAlignment.Bottom}, _VAlignment)
            Dim tutti As ContentAlignment(,) = {{ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight},
                                                {ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight},
                                                {ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight}}
            If h < 0 OrElse v < 0 Then
                Dim hp As Integer = (CInt(Math.Log(CInt(predefinito), 2)) Mod 4)
                Dim vp As Integer = (CInt(Math.Log(CInt(predefinito), 2)) \ 4)
                If h < 0 Then h = hp
                If v < 0 Then v = vp
            End If
            Return tutti(v, h)
        End Function
    End Class

    ''' <summary>Font, colours and text options of a control or of one of its parts.</summary>
    Public Class AppearanceObject
        Private _Font As Font
        Private _BackColor, _BackColor2, _ForeColor, _BorderColor As Color
        Private ReadOnly _Options As New AppearanceOptions
        Private ReadOnly _TextOptions As New TextOptions

        ''' <summary>Raised whenever a value changes, so the owner control can show it.</summary>
        Public Event Changed As EventHandler

        Public Sub New()
            _Options.Owner = Me
            _TextOptions.Owner = Me
        End Sub

        Friend Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Property Font As Font
            Get
                If _Font Is Nothing Then Return Control.DefaultFont
                Return _Font
            End Get
            Set(value As Font)
                _Font = value : _Options.UseFont = value IsNot Nothing
            End Set
        End Property
        Public Property BackColor As Color
            Get
                Return _BackColor
            End Get
            Set(value As Color)
                _BackColor = value : _Options.UseBackColor = Not value.IsEmpty
            End Set
        End Property
        Public Property BackColor2 As Color
            Get
                Return _BackColor2
            End Get
            Set(value As Color)
                _BackColor2 = value : OnChanged()
            End Set
        End Property
        Public Property ForeColor As Color
            Get
                Return _ForeColor
            End Get
            Set(value As Color)
                _ForeColor = value : _Options.UseForeColor = Not value.IsEmpty
            End Set
        End Property
        Public Property BorderColor As Color
            Get
                Return _BorderColor
            End Get
            Set(value As Color)
                _BorderColor = value : _Options.UseBorderColor = Not value.IsEmpty
            End Set
        End Property
        Public ReadOnly Property Options As AppearanceOptions
            Get
                Return _Options
            End Get
        End Property
        Public ReadOnly Property TextOptions As TextOptions
            Get
                Return _TextOptions
            End Get
        End Property
        Public Sub SetFont(f As Font)
            Font = f
        End Sub
        ''' <summary>
        ''' Unlike the library's Assign, which copies all of the source's appearance settings, this
        ''' stub leaves BackColor2, the text options and the UseTextOptions and UseImage flags as
        ''' they were.
        ''' </summary>
        Public Sub Assign(altro As AppearanceObject)
            If altro Is Nothing Then Return
            _Font = altro._Font : _BackColor = altro._BackColor : _ForeColor = altro._ForeColor : _BorderColor = altro._BorderColor
            _Options.UseFont = altro.Options.UseFont : _Options.UseBackColor = altro.Options.UseBackColor
            _Options.UseForeColor = altro.Options.UseForeColor : _Options.UseBorderColor = altro.Options.UseBorderColor
            OnChanged()
        End Sub

        ''' <summary>Shows the values in force on a Windows Forms control.</summary>
        Public Sub ApplicaA(c As Control)
            If c Is Nothing Then Return
            If _Options.UseFont AndAlso _Font IsNot Nothing Then c.Font = _Font
            If _Options.UseBackColor AndAlso Not _BackColor.IsEmpty Then
                Try
                    c.BackColor = _BackColor
                Catch ex As ArgumentException
                    c.BackColor = Color.FromArgb(255, _BackColor)
                End Try
            End If
            If _Options.UseForeColor AndAlso Not _ForeColor.IsEmpty Then c.ForeColor = _ForeColor
        End Sub
    End Class

    ''' <summary>An appearance that the designer code creates and hands to editor buttons.</summary>
    Public Class SerializableAppearanceObject
        Inherits AppearanceObject
    End Class

    ''' <summary>State appearances (normal, hovered, pressed, disabled) of an element.</summary>
    Public Class StateAppearances
        Inherits AppearanceObject
        Public ReadOnly Property Normal As New AppearanceObject
        Public ReadOnly Property Hovered As New AppearanceObject
        Public ReadOnly Property Pressed As New AppearanceObject
        Public ReadOnly Property Disabled As New AppearanceObject
    End Class

End Namespace

Namespace DevExpress.LookAndFeel

    Public Enum LookAndFeelStyle
        Flat = 0
        UltraFlat = 1
        Style3D = 2
        Office2003 = 3
        Skin = 4
    End Enum

    ''' <summary>Skins can't be drawn here: the values are kept and have no effect.</summary>
    Public Class UserLookAndFeel
        Public Property SkinName As String = ""
        Public Property UseDefaultLookAndFeel As Boolean = True
        Public Property Style As LookAndFeelStyle = LookAndFeelStyle.Skin
        Public Property SkinMaskColor As Color
        Public Property SkinMaskColor2 As Color
        Public Property UseWindowsXPTheme As Boolean
        Public Sub SetFlatStyle()
            Style = LookAndFeelStyle.Flat
        End Sub
        Public Sub SetUltraFlatStyle()
            Style = LookAndFeelStyle.UltraFlat
        End Sub
        Public Sub SetSkinStyle(nome As String)
            Style = LookAndFeelStyle.Skin : SkinName = nome
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>
    ''' Base of the editors' settings (an editor's Properties, a grid cell's editor). Each editor kind
    ''' derives from it; a grid or vertical grid reads it to build the cell editor.
    ''' </summary>
    Public Class RepositoryItem
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize

        Public Property Tag As Object
        Public Property Name As String = ""
        Public Property AutoHeight As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property AllowMouseWheel As Boolean = True
        Public Property NullText As String = ""
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property AppearanceFocused As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property AppearanceDisabled As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property AppearanceReadOnly As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property DisplayFormat As New DevExpress.XtraGrid.Columns.GridColumnFormatInfo

        ''' <summary>The editor control this item is the Properties of, if any.</summary>
        Public Property OwnerEdit As Control

        Public Event EditValueChanged As EventHandler
        Public Event Click As EventHandler
        Public Event DoubleClick As EventHandler

        Public Sub RaiseEditValueChanged(sender As Object, e As EventArgs)
            RaiseEvent EditValueChanged(sender, e)
        End Sub
        Public Sub RaiseClick(sender As Object, e As EventArgs)
            RaiseEvent Click(sender, e)
        End Sub
        Public Sub RaiseDoubleClick(sender As Object, e As EventArgs)
            RaiseEvent DoubleClick(sender, e)
        End Sub

        ''' <summary>Makes the control that edits one value of this kind (used by grids).</summary>
        Public Overridable Function CreaEditor() As Control
            Return New TextBox With {.ReadOnly = Me.ReadOnly}
        End Function

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Enum BorderStyles
        [Default] = 0
        NoBorder = 1
        Simple = 2
        Flat = 3
        HotFlat = 4
        UltraFlat = 5
        Style3D = 6
        Office2003 = 7
    End Enum

End Namespace
