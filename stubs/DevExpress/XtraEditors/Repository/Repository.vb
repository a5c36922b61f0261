' Stand-in for DevExpress (can't be had here): the settings of the text editors (an editor's
' Properties, a grid cell's editor). Covers only what Zenrerex calls; written from its callers.
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>Settings of a TextEdit; also turns values into text and back (mask) for editors and grids.</summary>
    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem

        ''' <summary>Raised when a setting changes, so the editor shows it.</summary>
        Friend Event Cambiato As EventHandler
        Public Event EditValueChanging(sender As Object, e As ChangingEventArgs)
        Private _MaxLength As Integer
        Private _UseSystemPasswordChar As Boolean
        Private _PasswordChar As Char = Nothing
        Public ReadOnly Property Mask As New DevExpress.XtraEditors.Mask.MaskProperties
        Public ReadOnly Property DisplayFormat As New DevExpress.Utils.FormatInfo
        Public ReadOnly Property AppearanceDropDown As New DevExpress.Utils.AppearanceObject
        Public Property EditValueChangedFiringMode As EditValueChangedFiringMode

        Public Sub New()
            AddHandler Mask.Cambiato, AddressOf Notifica
            AddHandler Appearance.Changed, AddressOf Notifica
        End Sub
        Friend Sub Notifica(sender As Object, e As EventArgs)
            RaiseEvent Cambiato(Me, EventArgs.Empty)
        End Sub
        Friend Sub Notifica()
            RaiseEvent Cambiato(Me, EventArgs.Empty)
        End Sub
        Public Sub RaiseEditValueChanging(sender As Object, e As ChangingEventArgs)
            RaiseEvent EditValueChanging(sender, e)
        End Sub

        Public Property MaxLength As Integer
            Get
                Return _MaxLength
            End Get
            Set(value As Integer)
                _MaxLength = value : Notifica()
            End Set
        End Property
        Public Property UseSystemPasswordChar As Boolean
            Get
                Return _UseSystemPasswordChar
            End Get
            Set(value As Boolean)
                _UseSystemPasswordChar = value : Notifica()
            End Set
        End Property
        Public Property PasswordChar As Char
            Get
                Return _PasswordChar
            End Get
            Set(value As Char)
                _PasswordChar = value : Notifica()
            End Set
        End Property

        ''' <summary>The text that shows a value (mask or display format applied).</summary>
        Public Overridable Function TestoDaValore(valore As Object) As String
            If valore Is Nothing OrElse IsDBNull(valore) Then Return ""
            If Mask.MaskType <> DevExpress.XtraEditors.Mask.MaskType.None Then Return Mask.Formatta(valore)
            If DisplayFormat.FormatString <> "" AndAlso TypeOf valore Is IFormattable Then
                Try
                    Return String.Format("{0:" & DisplayFormat.FormatString.Trim("{"c, "}"c).Replace("0:", "") & "}", valore)
                Catch ex As FormatException
                End Try
            End If
            Return valore.ToString()
        End Function

        ''' <summary>The value a typed text stands for.</summary>
        Public Overridable Function ValoreDaTesto(testo As String) As Object
            Return Mask.Interpreta(testo)
        End Function

        Public Overrides Function CreaEditor() As Control
            Return New DevExpress.XtraEditors.TextEdit(Me)
        End Function
    End Class

    Public Class RepositoryItemMemoEdit
        Inherits RepositoryItemTextEdit
        Private _ScrollBars As ScrollBars = ScrollBars.Vertical
        Public Property ScrollBars As ScrollBars
            Get
                Return _ScrollBars
            End Get
            Set(value As ScrollBars)
                _ScrollBars = value : Notifica()
            End Set
        End Property
        Public Overrides Function CreaEditor() As Control
            Return New DevExpress.XtraEditors.MemoEdit(Me)
        End Function
    End Class

    ''' <summary>Settings of a ButtonEdit: its buttons and whether the text can be typed.</summary>
    Public Class RepositoryItemButtonEdit
        Inherits RepositoryItemTextEdit
        Public Event ButtonClick As ButtonPressedEventHandler
        Public Event ButtonPressed As ButtonPressedEventHandler
        Private _TextEditStyle As TextEditStyles
        Public ReadOnly Property Buttons As New EditorButtonCollection

        Public Sub New()
            ' Only an exact RepositoryItemButtonEdit gets a default button in this stub, so the
            ' settings built on it here (combo box, spin, calc, lookup and the rest) start with an
            ' empty Buttons collection, unlike DevExpress, where each of these editors creates its
            ' own default drop-down or spin button.
            AddHandler Buttons.Modificata, AddressOf Notifica
            ' A new ButtonEdit (not the editors built on it) already has one button.
            If GetType(RepositoryItemButtonEdit) Is Me.GetType() Then Buttons.Predefinito = New EditorButton : Buttons.Add(Buttons.Predefinito)
        End Sub
        Public Property TextEditStyle As TextEditStyles
            Get
                Return _TextEditStyle
            End Get
            Set(value As TextEditStyles)
                _TextEditStyle = value : Notifica()
            End Set
        End Property
        Public Sub RaiseButtonClick(sender As Object, e As ButtonPressedEventArgs)
            RaiseEvent ButtonClick(sender, e)
        End Sub
        Public Sub RaiseButtonPressed(sender As Object, e As ButtonPressedEventArgs)
            RaiseEvent ButtonPressed(sender, e)
        End Sub
        Public Overrides Function CreaEditor() As Control
            Return New DevExpress.XtraEditors.ButtonEdit(Me)
        End Function
    End Class

    Public Class RepositoryItemMemoExEdit
        Inherits RepositoryItemButtonEdit
        Public Property ShowIcon As Boolean = True
        ''' <summary>
        ''' DevExpress's MemoExEdit opens a drop-down memo from its button, but this stub builds a
        ''' plain ButtonEdit over these settings, so no memo popup is shown.
        ''' </summary>
        Public Overrides Function CreaEditor() As Control
            Return New DevExpress.XtraEditors.ButtonEdit(Me)
        End Function
    End Class

    Public Class RepositoryItemComboBox
        Inherits RepositoryItemButtonEdit
        Public Event SelectedIndexChanged As EventHandler
        Public ReadOnly Property Items As New ComboBoxItemCollection
        Public Property ImmediatePopup As Boolean
        Public Sub New()
            AddHandler Items.Modificata, AddressOf Notifica
        End Sub
        Public Sub RaiseSelectedIndexChanged(sender As Object, e As EventArgs)
            RaiseEvent SelectedIndexChanged(sender, e)
        End Sub
        Public Overrides Function CreaEditor() As Control
            Return New DevExpress.XtraEditors.ComboBoxEdit(Me)
        End Function
    End Class

    Public Class RepositoryItemImageComboBox
        Inherits RepositoryItemComboBox
        Public Shadows ReadOnly Property Items As New ImageComboBoxItemCollection
        ''' <summary>An ImageList or ImageCollection whose Images(i) are shown beside the items.</summary>
        Public Property SmallImages As Object
        Public Property LargeImages As Object
        Public Sub New()
            AddHandler Items.Modificata, AddressOf Notifica
        End Sub
        Public Overrides Function TestoDaValore(valore As Object) As String
            Dim i As ImageComboBoxItem = Items.GetItem(valore)
            Return If(i IsNot Nothing, i.ToString(), MyBase.TestoDaValore(valore))
        End Function
        ''' <summary>The image of an item (from SmallImages), if any.</summary>
        Public Function Immagine(elemento As ImageComboBoxItem) As Image
            If elemento Is Nothing OrElse elemento.ImageIndex < 0 OrElse SmallImages Is Nothing Then Return Nothing
            Try
                Return CType(SmallImages.Images(elemento.ImageIndex), Image)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        Public Overrides Function CreaEditor() As Control
            Return New DevExpress.XtraEditors.ImageComboBoxEdit(Me)
        End Function
    End Class

    Public Class RepositoryItemCheckedComboBoxEdit
        Inherits RepositoryItemButtonEdit
        Public ReadOnly Property Items As New CheckedListBoxItemCollection
        Public Property SeparatorChar As Char = ","c
        Public Overrides Function CreaEditor() As Control
            Return New DevExpress.XtraEditors.CheckedComboBoxEdit(Me)
        End Function
    End Class

    Public Class RepositoryItemSpinEdit
        Inherits RepositoryItemButtonEdit
        Private _IsFloatValue As Boolean = True
        Private _MinValue, _MaxValue As Decimal
        Public Property IsFloatValue As Boolean
            Get
                Return _IsFloatValue
            End Get
            Set(value As Boolean)
                _IsFloatValue = value : Notifica()
            End Set
        End Property
        Public Property MinValue As Decimal
            Get
                Return _MinValue
            End Get
            Set(value As Decimal)
                _MinValue = value : Notifica()
            End Set
        End Property
        Public Property MaxValue As Decimal
            Get
                Return _MaxValue
            End Get
            Set(value As Decimal)
                _MaxValue = value : Notifica()
            End Set
        End Property
        Public Overrides Function ValoreDaTesto(testo As String) As Object
            Dim d As Decimal
            Dim v As Object = If(Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric, Mask.Interpreta(testo), Nothing)
            If v Is Nothing AndAlso Not Decimal.TryParse(testo, Globalization.NumberStyles.Any, Mask.Culture, d) Then Return 0D
            If v IsNot Nothing Then d = CDec(v)
            If Not _IsFloatValue Then d = Math.Round(d)
            If _MaxValue > _MinValue Then d = Math.Min(_MaxValue, Math.Max(_MinValue, d))
            Return d
        End Function
        Public Overrides Function TestoDaValore(valore As Object) As String
            If Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None AndAlso IsNumeric(valore) AndAlso Not _IsFloatValue Then Return CDec(valore).ToString("0")
            Return MyBase.TestoDaValore(valore)
        End Function
        Public Overrides Function CreaEditor() As Control
            Return New DevExpress.XtraEditors.SpinEdit(Me)
        End Function
    End Class

    Public Class RepositoryItemCalcEdit
        Inherits RepositoryItemButtonEdit
        Public Property Precision As Integer = 2
        Public Property ShowCloseButton As Boolean
        Public Property EditMask As String
            Get
                Return Mask.EditMask
            End Get
            Set(value As String)
                Mask.EditMask = value
            End Set
        End Property
        Public Overrides Function ValoreDaTesto(testo As String) As Object
            If Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric Then Return Mask.Interpreta(testo)
            Dim d As Decimal
            If Decimal.TryParse(testo, Globalization.NumberStyles.Any, Mask.Culture, d) Then Return Math.Round(d, Math.Max(0, Math.Min(28, Precision)))
            Return Nothing
        End Function
        Public Overrides Function CreaEditor() As Control
            Return New DevExpress.XtraEditors.CalcEdit(Me)
        End Function
    End Class

    ''' <summary>Settings of a LookUpEdit: the rows it lists and which fields it shows and returns.</summary>
    Public Class RepositoryItemLookUpEdit
        Inherits RepositoryItemButtonEdit
        Private _DataSource As Object
        Private _DisplayMember As String = ""
        Private _ValueMember As String = ""
        Public ReadOnly Property Columns As New LookUpColumnInfoCollection
        Public Property BestFitMode As BestFitMode
        Public Property DataSource As Object
            Get
                Return _DataSource
            End Get
            Set(value As Object)
                _DataSource = value : Notifica()
            End Set
        End Property
        Public Property DisplayMember As String
            Get
                Return _DisplayMember
            End Get
            Set(value As String)
                _DisplayMember = If(value, "") : Notifica()
            End Set
        End Property
        Public Property ValueMember As String
            Get
                Return _ValueMember
            End Get
            Set(value As String)
                _ValueMember = If(value, "") : Notifica()
            End Set
        End Property

        ''' <summary>The listed rows (DataRowView for a table) from DataSource.</summary>
        Public Function Oggetti() As List(Of Object)
            Dim sorgente As Object = _DataSource
            If TypeOf sorgente Is DataTable Then sorgente = CType(sorgente, DataTable).DefaultView
            If TypeOf sorgente Is ComponentModel.IListSource Then sorgente = CType(sorgente, ComponentModel.IListSource).GetList()
            If Not TypeOf sorgente Is IEnumerable Then Return New List(Of Object)
            Return CType(sorgente, IEnumerable).Cast(Of Object).ToList()
        End Function
        ''' <summary>The listed rows as (value, text) pairs.</summary>
        Public Function Righe() As List(Of KeyValuePair(Of Object, String))
            Return Oggetti().Select(Function(o) New KeyValuePair(Of Object, String)(Campo(o, _ValueMember), TestoCampo(Campo(o, _DisplayMember)))).ToList()
        End Function
        ''' <summary>A field of a listed row (the row itself when nome is empty).</summary>
        Public Shared Function Campo(o As Object, nome As String) As Object
            If nome = "" OrElse o Is Nothing Then Return o
            Dim p As ComponentModel.PropertyDescriptor = ComponentModel.TypeDescriptor.GetProperties(o).Find(nome, True)
            Return If(p Is Nothing, Nothing, p.GetValue(o))
        End Function
        Friend Shared Function TestoCampo(v As Object) As String
            Return If(v Is Nothing OrElse IsDBNull(v), "", v.ToString())
        End Function
        Public Overrides Function TestoDaValore(valore As Object) As String
            If valore Is Nothing OrElse IsDBNull(valore) Then Return NullText
            For Each kv In Righe()
                If Object.Equals(kv.Key, valore) OrElse (kv.Key IsNot Nothing AndAlso kv.Key.ToString() = valore.ToString()) Then Return kv.Value
            Next
            Return NullText
        End Function
        Public Overrides Function CreaEditor() As Control
            Return New DevExpress.XtraEditors.LookUpEdit(Me)
        End Function
    End Class

End Namespace
