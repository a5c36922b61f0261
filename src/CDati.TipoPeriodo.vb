' Declares two enumerations nested in the partial class CDati, one for report kinds and one for
' periods, each with implicit Integer values counted from zero in declaration order.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports Newtonsoft
Imports System.Xml.Serialization
Imports TXTextControl
Imports DevExpress.XtraPrinting.DataOutput
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Container
Imports DevExpress.XtraRichEdit.Menu
Imports Zenrerex.CDati


#Region "Odbc"

#End Region

Friend Partial Class CDati

    ''' <summary>
    ''' Nessuno is 0, so an unassigned TipoReport variable reads as Nessuno.
    ''' </summary>
    Enum TipoReport
        Nessuno
        SommaValori_STAB
        ValoriSottoTabella_STAB
        SommaValori
        ValoriSottoTabella
        ValoriTabella_STAB
        ValoriTabella
        Script
        ReportAI
    End Enum

    ''' <summary>
    ''' Members come in groups of day, week, month and year, so Anno2Prima is 11 and TuttoFuturo is
    ''' 21; inserting a member shifts every later value.
    ''' </summary>
    Enum TipoPeriodo
        GiornoCorrente
        SettimanaCorrente
        MeseCorrente
        AnnoCorrente
        Giornoprima
        SettimanaPrima
        MesePrima
        AnnoPrima
        Giorno2Prima
        Settimana2Prima
        Mese2Prima
        Anno2Prima
        GiornoDopo
        SettimanaDopo
        MeseDopo
        AnnoDopo
        Giorno2Dopo
        Settimana2Dopo
        Mese2Dopo
        Anno2Dopo
        TuttoPassato ' Aggiunto per query con data <=
        TuttoFuturo
    End Enum

#Region "Menu Personalizzati"



#End Region

End Class

#Region "Utility"


#End Region
