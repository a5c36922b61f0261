Imports System.Windows.Forms

Public Interface IToolE
    'Qui le proprietà
    Enum ToolType
        ''' <summary>
        ''' Null is the first member, so it is the value (0) of any ToolType that was never set.
        ''' </summary>
        Null
        FormDetail
        TableRow
        Program
    End Enum
    Property TableName As String
    Property Type As ToolType
    Property ToolName As String
    ''' <summary>
    ''' Permette l'accesso alle componenti di Nios 4.
    ''' Le varie componenti (aree, reports, tabelle, tools ...) espongono una proprietà N4 che permette di accedere all'altra conponenti
    ''' </summary>
    Property N4 As CZenrerex
    'Qui le procedure che dovranno essere implementate
    Property Seed As String
    ''' <summary>
    ''' There is one Execute method for each ToolType other than Null: Program, FormDetail and
    ''' TableRow.
    ''' </summary>
    Function ExecuteProgram(errorn As CZenrerex.CError) As Boolean
    Function ExecuteDetail(detail As CZenrerex.CDetail, errorn As CZenrerex.CError) As Boolean
    Function ExecuteTableRow(table As CZenrerex.CTableView, row As DataRow, errorn As CZenrerex.CError) As Boolean
    Property GGUID As String


End Interface
