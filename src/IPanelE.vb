Imports System.Windows.Forms
Imports DevExpress.XtraEditors

''' <summary>
''' Contract for a detail panel. It is Public, so panels built in other assemblies can implement it
''' and the host can call their operations.
''' </summary>
Public Interface IPanelE
    Property GGUID As String
    Property SEED As String
    Property TableName As String
    Property PanelName As String
    Property PanelControl As Control
    Property Detail As CZenrerex.CDetail
    ''' <summary>
    ''' Permette l'accesso alle componenti di Nios 4.
    ''' Le varie componenti (aree, reports, tabelle, tools ...) espongono una proprietà N4 che permette di accedere all'altra conponenti
    ''' </summary>
    Property N4 As CZenrerex
    'Qui le procedure che dovranno essere implementate
    Function Load(errorn As CZenrerex.CError) As Boolean
    ''' <summary>
    ''' Each operation reports through its Boolean result. errorn is passed ByVal, so an
    ''' implementation cannot replace the caller's error object.
    ''' </summary>
    Function Save(errorn As CZenrerex.CError) As Boolean
    Function Setup(errorn As CZenrerex.CError) As Boolean
    Function Update(errorn As CZenrerex.CError) As Boolean
    Function Delete(errorn As CZenrerex.CError) As Boolean
    Property Version As Integer
End Interface
