' Declares CTipoDocumento, a plain holder of public fields for one document type: its numeric ID,
' Sigla and Descrizione, FE layout and format defaults, ScontiDefault and ID_Sottoconto.
Imports DevExpress.XtraEditors
Imports System.Drawing.Printing
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraBars
Imports NCalc
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrintingLinks


Module MStampa

    Public Class CTipoDocumento
        Public IDDocumento As Integer
        Public Sigla As String
        Public Descrizione As String
        Public ID_Layout_FE_Default As Integer
        Public Codice_Formato_FE As String
        Public Descrizione_Formato_FE As String
        Public ScontiDefault As String
        Public ID_Sottoconto As Integer
    End Class

End Module
