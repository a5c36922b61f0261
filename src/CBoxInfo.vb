''' <summary>
''' Holds settings for a box: a grid column display format, a kind from TipoBoxInfo (none, total or
''' partial), the strings CampoData and CampoValore, and an SQL filter text. It only stores values:
''' each property returns exactly what was last assigned, and the constructor runs the designer's
''' InitializeComponent.
''' </summary>
Friend Class CBoxInfo
#Region "Proprieta"
    Private _Formato As DevExpress.XtraGrid.Columns.GridColumnFormatInfo = Nothing
    Public Property Formato() As DevExpress.XtraGrid.Columns.GridColumnFormatInfo
        Get
            Return _Formato
        End Get
        Set(ByVal fmt As DevExpress.XtraGrid.Columns.GridColumnFormatInfo)
            _Formato = fmt
        End Set
    End Property

    Public Enum TipoBoxInfo
        Nessuno = 0
        Totale = 1
        Parziale = 2
    End Enum

    Private _Tipo As TipoBoxInfo = TipoBoxInfo.Nessuno
    Public Property Tipo() As TipoBoxInfo
        Get
            Return _Tipo
        End Get
        Set(ByVal tipoinfo As TipoBoxInfo)
            _Tipo = tipoinfo
        End Set
    End Property

    Private _CampoData As String = ""
    Public Property CampoData() As String
        Get
            Return _CampoData
        End Get
        Set(ByVal valoreData As String)
            _CampoData = valoreData
        End Set
    End Property

    Private _CampoValore As String = ""
    Public Property CampoValore() As String
        Get
            Return _CampoValore
        End Get
        Set(ByVal Valore As String)
            _CampoValore = Valore
        End Set
    End Property
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' CampoData and CampoValore start as empty strings, but FiltroSQL starts as Nothing. A caller
    ''' that reads it before assigning it gets Nothing rather than an empty string.
    ''' </summary>
    Private _FiltroSQL As String
    Public Property FiltroSQL() As String
        Get
            Return _FiltroSQL
        End Get
        Set(ByVal fl As String)
            _FiltroSQL = fl
        End Set
    End Property

End Class
