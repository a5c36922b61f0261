' Contract for a report built on a CReportBase with JObject settings, belonging to a
' CElencoReport.
Imports DevExpress.Utils.Extensions.Internal
Imports Newtonsoft.Json.Linq

Friend Interface IReport
    Property ElencoReport As CElencoReport
    Property Settaggi As JObject
    Property ReportBase As CReportBase
    Sub PremutoBottoneAzioni()
    Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
    Sub Process()
    Sub ControllaValori(F As FSceltaSuVGriglia)
    ''' <summary>
    ''' Impostazioni takes and returns settings as a string, with failures passed back by reference.
    ''' </summary>
    Function Impostazioni(StringaImpostazioni As String, ByRef errore As CPocketSell.CErrore) As String
    Sub Aggiorna()
End Interface
