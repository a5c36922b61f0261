' Public report contract with identity properties, a hosting control, N4 access to other
' components, and refresh, execute and positioned actions calls.
Imports DevExpress.XtraVerticalGrid.Rows

Public Interface IReportE
    Property ReportName As String
    Property ReportGroup As String
    Property Displayable As Double
    Property Seed As String

    Property GGUID As String
    Property PanelReport As Control

    Property N4 As CZenrerex
    Sub Update()
    Sub PushExecute()
    Sub PushActions(Position As Point)
End Interface
