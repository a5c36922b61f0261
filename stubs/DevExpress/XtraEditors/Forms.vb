' Stand-in for DevExpress (can't be had here): forms, ribbon form, wait form manager and flyout
' panel. Covers only what Zenrerex calls; built on Windows Forms (skins are kept and not drawn).
Imports System.ComponentModel

Namespace DevExpress.XtraEditors

    ''' <summary>A Windows Form with the look-and-feel and appearance settings of the callers.</summary>
    Public Class XtraForm
        Inherits Form
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject

        Public Sub New()
            AddHandler Appearance.Changed, Sub() Appearance.ApplicaA(Me)
        End Sub

        Public Property BackgroundImageStore As Image
            Get
                Return BackgroundImage
            End Get
            Set(value As Image)
                BackgroundImage = value
            End Set
        End Property
        Public Property BackgroundImageLayoutStore As ImageLayout
            Get
                Return BackgroundImageLayout
            End Get
            Set(value As ImageLayout)
                BackgroundImageLayout = value
            End Set
        End Property
    End Class

End Namespace

Namespace DevExpress.XtraBars.Ribbon

    Public Class RibbonForm
        Inherits DevExpress.XtraEditors.XtraForm
    End Class

End Namespace

Namespace DevExpress.XtraSplashScreen

    ''' <summary>Shows the given wait form (if it is a Form) without blocking; caption and description go
    ''' to its SetCaption/SetDescription methods when it has them, else to its title.</summary>
    Public Class SplashScreenManager
        Inherits Component
        Private ReadOnly _Padre As Form
        Private ReadOnly _Tipo As Type
        Private _Modulo As Form
        Public Property ClosingDelay As Integer

        Public Sub New(padre As Form, tipoModulo As Type, dissolvenzaEntrata As Boolean, dissolvenzaUscita As Boolean)
            _Padre = padre : _Tipo = tipoModulo
        End Sub

        Public ReadOnly Property IsSplashFormVisible As Boolean
            Get
                Return _Modulo IsNot Nothing AndAlso Not _Modulo.IsDisposed AndAlso _Modulo.Visible
            End Get
        End Property

        Public Sub ShowWaitForm()
            If IsSplashFormVisible OrElse _Tipo Is Nothing OrElse Not GetType(Form).IsAssignableFrom(_Tipo) Then Return
            Try
                _Modulo = CType(Activator.CreateInstance(_Tipo), Form)
                _Modulo.StartPosition = FormStartPosition.CenterScreen
                _Modulo.ShowInTaskbar = False
                _Modulo.TopMost = True
                _Modulo.Show()
                _Modulo.Refresh()
            Catch ex As Exception
                _Modulo = Nothing
            End Try
        End Sub

        Public Sub CloseWaitForm()
            If _Modulo IsNot Nothing AndAlso Not _Modulo.IsDisposed Then _Modulo.Close()
            _Modulo = Nothing
        End Sub

        Public Sub SetWaitFormCaption(testo As String)
            Imposta("SetCaption", testo, True)
        End Sub
        Public Sub SetWaitFormDescription(testo As String)
            Imposta("SetDescription", testo, False)
        End Sub

        Private Sub Imposta(metodo As String, testo As String, titolo As Boolean)
            If Not IsSplashFormVisible Then Return
            Dim m = _Modulo.GetType().GetMethod(metodo, New Type() {GetType(String)})
            If m IsNot Nothing Then
                m.Invoke(_Modulo, New Object() {testo})
            ElseIf titolo Then
                _Modulo.Text = testo
            End If
            _Modulo.Refresh()
        End Sub
    End Class

End Namespace

Namespace DevExpress.Utils

    ''' <summary>A panel that pops up over its owner; here a Panel shown and hidden in place.</summary>
    Public Class FlyoutPanel
        Inherits Panel
        Implements ISupportInitialize
        Public Sub New()
            Visible = False ' hidden until ShowPopup
        End Sub
        Public ReadOnly Property IsPopupOpen As Boolean
            Get
                Return Visible
            End Get
        End Property
        Public Sub ShowPopup()
            Visible = True : BringToFront()
        End Sub
        Public Sub HidePopup()
            Visible = False
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>The content area of a FlyoutPanel (with an optional picture).</summary>
    Public Class FlyoutPanelControl
        Inherits Panel
        Implements ISupportInitialize
        Public Property FlyoutPanel As FlyoutPanel
        Public Property ContentImage As Image
            Get
                Return BackgroundImage
            End Get
            Set(value As Image)
                BackgroundImage = value : BackgroundImageLayout = ImageLayout.Center
            End Set
        End Property
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
