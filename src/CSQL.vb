' Runs an SQL statement typed into a button editor and shows query results in a grid, which
' another editor button can export. Enter or the first button calls EseguiSQL, which screens the
' text by NT.SuperU before any database call. Statements beginning with update, insert or delete
' go to NT.Sistema.EseguiSQL. All other text is loaded with NT.Sistema.Tabella and bound to
' Griglia.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid
Imports Zenrerex.FMessaggio

Partial Class CSQL
    Public Editor As FEditorScriptLUA = Nothing
    Sub New()
        InitializeComponent()


    End Sub
    Private Sub ButtonEdit1_ButtonPressed(sender As Object, e As ButtonPressedEventArgs) Handles ButtonEdit1.ButtonPressed
        ' Button index 0 runs the statement, and any other button exports the grid.
        If e.Button.Index = 0 Then
            EseguiSQL()
            Return
        End If

        If Not NT.EsportaGriglia(Griglia, Errore, "Data") Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        Else
            FM.VisualizzaConferma(NT.TR("EXPORTDATACOMPLETE"))
        End If
    End Sub
    Private Sub EseguiSQL()
        Try
            If ButtonEdit1.Text = "" Then Return

            Dim MySql As String = ButtonEdit1.Text
            Dim Comando As String = LCase(MySql.Trim())
            If Not NT.SuperU Then
                ' Trailing semicolons are stripped, so "select * from t;" passes, while "select 1;
                ' drop table t" still contains a semicolon and is rejected.
                Dim Verifica As String = Comando.TrimEnd(";"c).TrimEnd()
                If Not Verifica.StartsWith("select") OrElse Verifica.Contains(";") Then
                    visualizzaerrore("NO SQL UPDATE/INSERT/DELETE/DROP!")
                    Return
                End If
            End If
            ' This tests substrings of the whole text, so a non-superuser select naming a column
            ' such as last_update is refused too, while a superuser must confirm instead.
            If InStr(LCase(MySql), "update") > 0 Or InStr(LCase(MySql), "insert") > 0 Or InStr(LCase(MySql), "delete") > 0 Or InStr(LCase(MySql), "drop") > 0 Then
                If Not NT.SuperU Then
                    visualizzaerrore("NO SQL UPDATE/INSERT/DELETE/DROP!")
                    Return
                Else
                    If NT.CBOX("SURE?", TipoPulsanti.SINO, TipoIcona.Critico, "OK") = TipoMessaggio.No Then Return
                End If
            End If

            ' Both paths clear the columns, so columns from an earlier result do not stay in the
            ' grid.
            VistaGriglia.Columns.Clear()

            ' The test runs on the trimmed, lowercased text. Any other statement, including a
            ' confirmed drop, falls through to Tabella.
            If Comando.StartsWith("update") Or Comando.StartsWith("insert") Or Comando.StartsWith("delete") Then
                If Not NT.Sistema.EseguiSQL(MySql, Errore, "SQLERR", True) Then
                    visualizzaerrore(Errore.MessaggioErrore)
                    Return
                Else
                    If Not IsNothing(FM) Then FM.VisualizzaConferma("DONE!")
                    Return
                End If
            End If

            Dim dt As DataTable = NT.Sistema.Tabella(ButtonEdit1.Text)
            Griglia.DataSource = dt
            If IsNothing(dt) Then Return
            If dt.TableName = "" Then Return

        Catch ex As Exception
            visualizzaerrore(ex.Message)
        End Try
    End Sub
    Private Sub TextEdit1_KeyDown(sender As Object, e As KeyEventArgs) Handles ButtonEdit1.KeyDown
        If e.KeyCode = Keys.Enter Then EseguiSQL()
    End Sub

    Private Sub VistaGriglia_RowCellStyle(sender As Object, e As RowCellStyleEventArgs) Handles VistaGriglia.RowCellStyle
        Try
            If VistaGriglia.IsFilterRow(e.RowHandle) Then
                e.Appearance.BackColor = NT.ColoreFiltro
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Errors go to the hosting Editor when one is assigned, otherwise to FM.
    ''' </summary>
    Private Sub visualizzaerrore(messaggio As String)
        If Not IsNothing(Editor) Then
            Editor.VisualizzaErrore(messaggio)
        Else
            FM.VisualizzaErrore(messaggio)

        End If
    End Sub


End Class
