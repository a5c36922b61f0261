Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  Classe di risorse fortemente tipizzata per la ricerca di stringhe localizzate e così via.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Restituisce l'istanza di ResourceManager nella cache utilizzata da questa classe.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Zenrerex.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Esegue l'override della proprietà CurrentUICulture del thread corrente per tutte le
        '''  ricerche di risorse eseguite utilizzando questa classe di risorse fortemente tipizzata.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _2_utenti() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2_utenti", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _3_utenti() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3_utenti", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _5_utenti() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5_utenti", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property addons_zenrerex() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("addons_zenrerex", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property allerta() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("allerta", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property android_logo_black() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("android_logo_black", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property android_logo_white() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("android_logo_white", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Icon simile a (Icona).
        '''</summary>
        Friend ReadOnly Property AppIcon() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AppIcon", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property apple_logo_black() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("apple_logo_black", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property apple_logo_white() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("apple_logo_white", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property bg_splash() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("bg_splash", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property broken_link32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("broken_link32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata.
        '''</summary>
        Friend ReadOnly Property cloud_done_en() As String
            Get
                Return ResourceManager.GetString("cloud_done_en", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata.
        '''</summary>
        Friend ReadOnly Property cloud_done_it() As String
            Get
                Return ResourceManager.GetString("cloud_done_it", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata.
        '''</summary>
        Friend ReadOnly Property EN() As String
            Get
                Return ResourceManager.GetString("EN", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata.
        '''</summary>
        Friend ReadOnly Property ES() As String
            Get
                Return ResourceManager.GetString("ES", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property fasciacloud() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fasciacloud", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata.
        '''</summary>
        Friend ReadOnly Property FR() As String
            Get
                Return ResourceManager.GetString("FR", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property giove() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("giove", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property icona_cloud_con_sistemi() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("icona_cloud_con_sistemi", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property icona_cloud_little() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("icona_cloud_little", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property icona_web_20() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("icona_web_20", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property info() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("info", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata.
        '''</summary>
        Friend ReadOnly Property IT() As String
            Get
                Return ResourceManager.GetString("IT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property logonios4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("logonios4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property logotondo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("logotondo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property logotondo64() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("logotondo64", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property mac_os_X_logo_black() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mac_os_X_logo_black", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property mac_os_X_logo_white() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mac_os_X_logo_white", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property p_n4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("p_n4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata.
        '''</summary>
        Friend ReadOnly Property privacy_EN() As String
            Get
                Return ResourceManager.GetString("privacy_EN", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata.
        '''</summary>
        Friend ReadOnly Property privacy_IT() As String
            Get
                Return ResourceManager.GetString("privacy_IT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property prova_cloud_per_30_giorni() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("prova_cloud_per_30_giorni", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property razzo_pro() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("razzo_pro", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property razzo_standard() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("razzo_standard", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property razzo32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("razzo32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata.
        '''</summary>
        Friend ReadOnly Property RO() As String
            Get
                Return ResourceManager.GetString("RO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property saturno() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("saturno", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata.
        '''</summary>
        Friend ReadOnly Property Script_Card() As String
            Get
                Return ResourceManager.GetString("Script_Card", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata.
        '''</summary>
        Friend ReadOnly Property Script_DataSync() As String
            Get
                Return ResourceManager.GetString("Script_DataSync", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata.
        '''</summary>
        Friend ReadOnly Property Script_DeleteSync() As String
            Get
                Return ResourceManager.GetString("Script_DeleteSync", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata.
        '''</summary>
        Friend ReadOnly Property Script_FieldCard() As String
            Get
                Return ResourceManager.GetString("Script_FieldCard", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata.
        '''</summary>
        Friend ReadOnly Property Script_FieldRow() As String
            Get
                Return ResourceManager.GetString("Script_FieldRow", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata.
        '''</summary>
        Friend ReadOnly Property Script_GGUIDRow() As String
            Get
                Return ResourceManager.GetString("Script_GGUIDRow", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata.
        '''</summary>
        Friend ReadOnly Property Script_Program() As String
            Get
                Return ResourceManager.GetString("Script_Program", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata.
        '''</summary>
        Friend ReadOnly Property Script_Row() As String
            Get
                Return ResourceManager.GetString("Script_Row", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata.
        '''</summary>
        Friend ReadOnly Property settaggi() As String
            Get
                Return ResourceManager.GetString("settaggi", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property start1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("start1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property start2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("start2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property start3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("start3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property terra() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("terra", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property web_20_black() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("web_20_black", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property windows_black() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("windows_black", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property windows_white() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("windows_white", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property A24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property A24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property A50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property A50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property B24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("B24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property B24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("B24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property B50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("B50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property B50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("B50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property C24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("C24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property C24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("C24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property C50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("C50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property C50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("C50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property D24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("D24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property D24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("D24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property D50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("D50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property D50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("D50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property E24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property E24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property E50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property E50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property F24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("F24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property F24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("F24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property F50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("F50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property F50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("F50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property G24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("G24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property G24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("G24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property G50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("G50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property G50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("G50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property H24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("H24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property H24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("H24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property H50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("H50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property H50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("H50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property I24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("I24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property I24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("I24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property I50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("I50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property I50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("I50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property L24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("L24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property L24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("L24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property L50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("L50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property L50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("L50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property M24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("M24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property M24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("M24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property M50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("M50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property M50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("M50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property N24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("N24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property N24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("N24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property N50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("N50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property N50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("N50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property O24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("O24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property O24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("O24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property O50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("O50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property O50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("O50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property P24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("P24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property P24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("P24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property P50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("P50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property P50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("P50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Q24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Q24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Q24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Q24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Q50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Q50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Q50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Q50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property R24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("R24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property R24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("R24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property R50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("R50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property R50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("R50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property S24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property S24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property S50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property S50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property T24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("T24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property T24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("T24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property T50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("T50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property T50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("T50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property U24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("U24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property U24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("U24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property U50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("U50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property U50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("U50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property V24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("V24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property V24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("V24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property V50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("V50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property V50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("V50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Z24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Z24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Z24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Z24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Z50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Z50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Z50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Z50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZA24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZA24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZA24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZA24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZA50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZA50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZA50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZA50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZB24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZB24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZB24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZB24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZB50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZB50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZB50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZB50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZC24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZC24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZC24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZC24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZC50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZC50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZC50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZC50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZD24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZD24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZD24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZD24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZD50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZD50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZE24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZE24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZE24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZE24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZE50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZE50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZE50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZE50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZF24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZF24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZF24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZF24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZF50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZF50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZF50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZF50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZG24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZG24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZG24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZG24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZG50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZG50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZG50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZG50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZH24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZH24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZH24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZH24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZH50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZH50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZH50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZH50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZI24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZI24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZI24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZI24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZI50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZI50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZI50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZI50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZL24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZL24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZL24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZL24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZL50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZL50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZL50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZL50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZM24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZM24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZM24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZM24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZM50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZM50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZM50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZM50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZN24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZN24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZN24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZN24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZN50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZN50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZN50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZN50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZO24B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZO24B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZO24N() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZO24N", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZO50B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZO50B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ZO50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZO50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property a_destra24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a_destra24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property a_sinistra24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a_sinistra24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property abacus32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("abacus32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property access232() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("access232", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property add24s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("add24s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property add32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("add32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property add_column32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("add_column32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property add_row32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("add_row32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property addbb24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("addbb24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property address32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("address32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property address_book32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("address_book32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property align_justify32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("align_justify32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property allerta1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("allerta1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property alphabet_latin32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("alphabet_latin32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property anonymous_1_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("anonymous_1_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property apri22nero() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("apri22nero", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property arrow24b() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("arrow24b", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property arrow_down32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("arrow_down32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property arrow_left32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("arrow_left32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property arrow_right32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("arrow_right32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property arrow_up32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("arrow_up32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property arrowdx24b() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("arrowdx24b", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property barcode32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("barcode32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property barcode_edit32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("barcode_edit32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property bell32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("bell32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property bomb32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("bomb32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property box32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("box32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property button32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("button32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property calendar321() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("calendar321", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property calendar3231() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("calendar3231", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property calendar325() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("calendar325", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property calendar327() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("calendar327", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property calendar32t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("calendar32t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property calendar_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("calendar_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property call_center_agent32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("call_center_agent32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property cancel32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cancel32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property cestino22nero() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cestino22nero", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property chat_exclamation32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("chat_exclamation32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property chatbot32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("chatbot32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property check_box_empty32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("check_box_empty32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property checkmail256() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("checkmail256", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property checkmark32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("checkmark32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property chiave16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("chiave16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property close24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("close24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property close32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("close32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property close_128() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("close_128", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property cloud32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cloud32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property cloud_add32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cloud_add32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property cloud_clock32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cloud_clock32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property cloud_computing512() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cloud_computing512", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property cloud_lanvebex_en() As String
            Get
                Return ResourceManager.GetString("cloud_lanvebex_en", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property cloud_lanvebex_it() As String
            Get
                Return ResourceManager.GetString("cloud_lanvebex_it", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property cloud_up32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cloud_up32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property cloud_warning128() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cloud_warning128", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property cloud_zoom32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cloud_zoom32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property cms32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cms32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property cms_edit32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cms_edit32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property cms_up32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cms_up32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property coding32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("coding32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property colonna32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colonna32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property column_close32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("column_close32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property column_down32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("column_down32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property column_edit32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("column_edit32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property column_up32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("column_up32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property columns322() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("columns322", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property comment32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("comment32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property connect_to_database256() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("connect_to_database256", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property copy2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("copy2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property copy232() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("copy232", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property cube_add32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cube_add32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property curriculum32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("curriculum32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dash1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dash1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dash10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dash10", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dash11() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dash11", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dash12() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dash12", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dash13() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dash13", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dash14() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dash14", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dash15() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dash15", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dash16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dash16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dash2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dash2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dash3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dash3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dash32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dash32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dash4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dash4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dash5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dash5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dash6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dash6", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dash7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dash7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dash8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dash8", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dash9() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dash9", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property database256() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("database256", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property database32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("database32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property database_add32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("database_add32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property database_up32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("database_up32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property database_zoom32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("database_zoom32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property databasew24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("databasew24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property delete_registry32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("delete_registry32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property diagram16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("diagram16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property diagram32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("diagram32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property diagram64() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("diagram64", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property disco16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("disco16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property disconnect32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("disconnect32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property diskette32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("diskette32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property diskette_warning128() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("diskette_warning128", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property diskette_warning64() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("diskette_warning64", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property distribute_columns32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("distribute_columns32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property distribute_rows32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("distribute_rows32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property document32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("document32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property document_add32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("document_add32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property document_close32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("document_close32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property done24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("done24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property done32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("done32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property download32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("download32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property duplicate16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("duplicate16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ecology24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ecology24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property edit18_black() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("edit18_black", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property edit32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("edit32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property edit_table_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("edit_table_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property edita16nero() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("edita16nero", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property edita22nero() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("edita22nero", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property equipment32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("equipment32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property esporta16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("esporta16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property export32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("export32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property export_database32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("export_database32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property eye_aperto16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("eye_aperto16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property eye_chiuso16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("eye_chiuso16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property faq32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("faq32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property field32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("field32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property field_binary32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("field_binary32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property field_close32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("field_close32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property field_date32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("field_date32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property field_edit32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("field_edit32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property field_image32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("field_image32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property field_image_edit32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("field_image_edit32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property field_number32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("field_number32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property field_star32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("field_star32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property file_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("file_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property file_format_doc32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("file_format_doc32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property file_format_pdf32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("file_format_pdf32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property file_format_rtf32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("file_format_rtf32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property file_format_txt32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("file_format_txt32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property fill32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fill32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property filter32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("filter32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property flag32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flag32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property flow32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flow32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property folder232() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("folder232", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property folder24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("folder24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property folder2_add32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("folder2_add32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property folder_open32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("folder_open32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property folder_y32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("folder_y32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property font_bold32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("font_bold32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property font_color32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("font_color32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property font_italic32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("font_italic32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property footer32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("footer32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property fracciascript16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fracciascript16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property fragments_lua() As String
            Get
                Return ResourceManager.GetString("fragments_lua", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property frecciagiu() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("frecciagiu", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property frecciagiun() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("frecciagiun", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property function16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("function16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property function32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("function32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property giu_18_black() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("giu_18_black", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property glossario_zenrerex_lua() As String
            Get
                Return ResourceManager.GetString("glossario_zenrerex_lua", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property gridw32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("gridw32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property header32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("header32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property height32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("height32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property help32b() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("help32b", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property help_128() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("help_128", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property horizontal_line32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("horizontal_line32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property if32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("if32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property import_database32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("import_database32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property importa16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("importa16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property inbox32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("inbox32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property inbox32b() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("inbox32b", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property indicatore32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("indicatore32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property info32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("info32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property info_128() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("info_128", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property insert_field32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("insert_field32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property insert_image32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("insert_image32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property insert_table32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("insert_table32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property invoice_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("invoice_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property istogramma32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("istogramma32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property key32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("key32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property keyhand32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("keyhand32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property labels32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("labels32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property larghezzac32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("larghezzac32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property lens16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("lens16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property loupe16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("loupe16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property mail10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mail10", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property map32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("map32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property match_height32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("match_height32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property merge_columns32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("merge_columns32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property message64() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("message64", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property mondo10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mondo10", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property more16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("more16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property network256() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("network256", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property night_mode32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("night_mode32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property noedit32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("noedit32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notepad32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notepad32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_10", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_11() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_11", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_12() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_12", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_13() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_13", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_14() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_14", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_15() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_15", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_17() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_17", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_18() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_18", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_19() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_19", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_20() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_20", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_21() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_21", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_22() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_22", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_23() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_23", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_25() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_25", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_26() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_26", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_27() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_27", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_28() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_28", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_29() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_29", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_30() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_30", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_31() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_31", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_33() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_33", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_34() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_34", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_35() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_35", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_36() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_36", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_37() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_37", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_38() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_38", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_39() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_39", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_40() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_40", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_6", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_8", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property notifica_9() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("notifica_9", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property opzioni18b() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("opzioni18b", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property outbox32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("outbox32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property page_border32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("page_border32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property page_color32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("page_color32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property paste32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("paste32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property pathfinder_substract32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pathfinder_substract32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property pencil24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pencil24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property penna16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("penna16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property persona32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("persona32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property personal_card256() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("personal_card256", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property piechart32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("piechart32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property placebarcode() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("placebarcode", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property placeholder() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("placeholder", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property placeholder32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("placeholder32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property populate_database32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("populate_database32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property printer32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("printer32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property promtp16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("promtp16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property push_pin() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("push_pin", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property push_pin2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("push_pin2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property quarto32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("quarto32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property quick_parts32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("quick_parts32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property r1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("r1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property r10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("r10", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property r11() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("r11", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property r12() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("r12", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property r2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("r2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property r3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("r3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property r4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("r4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property r5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("r5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property r6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("r6", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property r7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("r7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property r8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("r8", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property r9() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("r9", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property redesign32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("redesign32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property refresh16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("refresh16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property refresh32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("refresh32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property refresh32b() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("refresh32b", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property relational32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("relational32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property reply32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("reply32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property rete16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("rete16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property riga32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("riga32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property risk_128() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("risk_128", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ritorno16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ritorno16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property robot32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("robot32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property robotcolor32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("robotcolor32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property roboterror32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("roboterror32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property round32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("round32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property row32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("row32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property row_close32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("row_close32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property row_down32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("row_down32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property row_up32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("row_up32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property s1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("s1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property s12() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("s12", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property s2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("s2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property s3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("s3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property s4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("s4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property s5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("s5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property s6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("s6", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property s8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("s8", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property schema() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("schema", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property scissors32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("scissors32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property script32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("script32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property search16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("search16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property security_levels32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("security_levels32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property selettoretab32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("selettoretab32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property sfondobenvenuto1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sfondobenvenuto1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property sfondobenvenuto2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sfondobenvenuto2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property sfondobenvenuto3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sfondobenvenuto3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property sfondobenvenuto4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sfondobenvenuto4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property sfondobenvenuto5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sfondobenvenuto5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property sfondobenvenuto6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sfondobenvenuto6", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property sfondobenvenuto7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sfondobenvenuto7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property sort_az16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sort_az16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property sort_za16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sort_za16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property split_cells32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("split_cells32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property split_columns32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("split_columns32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property split_table32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("split_table32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property sqlserver32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sqlserver32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property star64() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("star64", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property stick_man32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("stick_man32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property storage_432() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("storage_432", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property su_18_black() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("su_18_black", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property svuota_tabella16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("svuota_tabella16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property table32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("table32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property table_close32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("table_close32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property table_edit32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("table_edit32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property table_footer32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("table_footer32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property table_header32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("table_header32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property table_star32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("table_star32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property tablegrid16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tablegrid16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property target24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("target24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property technical_wrench24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("technical_wrench24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property technical_wrench32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("technical_wrench32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property telefono10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("telefono10", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property trash_can32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("trash_can32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property trash_empty32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("trash_empty32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property upgrade512() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("upgrade512", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property upgrade_to_cloud_24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("upgrade_to_cloud_24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property videot32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("videot32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property vuoto24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("vuoto24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property vuoto32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("vuoto32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property vuoto50() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("vuoto50", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property width32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("width32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property windows32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("windows32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property wizard32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("wizard32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property word_wrap232() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("word_wrap232", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property world32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("world32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property youtube32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("youtube32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property zd50G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zd50G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property book32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("book32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property chat32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("chat32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property discount32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("discount32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property discount32b() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("discount32b", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property power_button32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("power_button32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property the_sum_of32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("the_sum_of32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property zero32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zero32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
