' Public contract for a table-bound section panel: Initialize, Refresh and Add return success and
' take a CError, while UseAdd and LabelAdd configure the Add action.
Imports DevExpress.XtraEditors

Public Interface ISectionE

    Property N4 As CZenrerex
    Property SectionName As String
    Property GGUID As String
    Property Panel As Control
    Property TableName As String
    Property SEED As String
    Function Initialize(errorn As CZenrerex.CError) As Boolean
    Function Refresh(errorn As CZenrerex.CError) As Boolean
    Property UseAdd() As Boolean
    Property LabelAdd As String
    Function Add(errorn As CZenrerex.CError) As Boolean

End Interface
