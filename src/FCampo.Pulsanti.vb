' Holds the button and editor handlers of the field form, covering saving, resetting, deleting and
' help for one database field. SalvaAntipacchettoCampo wraps the field's table and name in a
' "clean_fields" structure and hands it to NT.SalvaPacchettoRewind. While Campo.GGUID is empty,
' the handlers fill in the form: the load handler fills the type list, and the description editor
' also fills the name row. SimpleButton1 runs a reset or a delete depending on its current
' caption. A delete clears the row from the editor grid, reloads the base tables, syncs and closes
' the form.
#Region "Imports"

Imports DevExpress.Data.Filtering
Imports DevExpress.XtraBars
Imports DevExpress
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.XtraBars.Docking
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraTab
Imports DevExpress.XtraRichEdit.API.Native
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraCharts
Imports DevExpress.XtraVerticalGrid.Rows
Imports Newtonsoft.Json
Imports DevExpress.Web
Imports Zenrerex.SistemReason
Imports DevExpress.XtraLayout.Customization
Imports DevExpress.XtraExport
Imports DevExpress.XtraLayout
Imports DevExpress.XtraReports.UI
Imports Ionic.Zip
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraScheduler.Drawing
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraGauges.Core.Model
Imports System.Web
Imports DevExpress.XtraCharts.Designer.Native
Imports DevExpress.CodeParser
Imports TXTextControl
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraMap.Drawing
Imports DevExpress.XtraRichEdit.Model
Imports TXTextControl.Linebreaks
Imports DevExpress.XtraPivotGrid.ViewInfo
Imports DevExpress.XtraCharts.Localization
Imports DevExpress.XtraEditors.Drawing
Imports Zenrerex_Comuni_Estero.Tabella_Nazioni
Imports DevExpress.XtraEditors.Filtering
Imports DevExpress.Charts.Model
Imports Newtonsoft.Json.Linq
Imports System.Web.UI.WebControls

#End Region

Partial Class FCampo
    Inherits DevExpress.XtraEditors.XtraForm


    Private Sub SalvaAntipacchettoCampo(ByVal Campo As CDati.CCampo)


        ' Builds the nesting {"clean_fields": {table: [field]}}, holding exactly one table key
        ' with a one-item list containing this field's name.
        Dim AntiPResett As New Dictionary(Of String, Object)
        AntiPResett.Add("clean_fields", New Dictionary(Of String, List(Of String)))
        AntiPResett("clean_fields").add(Campo.NomeTabella, New List(Of String))
        AntiPResett("clean_fields")(Campo.NomeTabella).add(Campo.NomeCampo)

        ' The label is the translated text followed by "(table-field)". Any failure is written
        ' into the shared Errore and is not checked here.
        MMain.NT.SalvaPacchettoRewind(MMain.NT.Sistema, AntiPResett, NT.TR("CREATEFIELD2") & " (" & Campo.NomeTabella & "-" & Campo.NomeCampo & ")", Errore)


    End Sub


    Private Sub RepositoryItemComboBox1_EditValueChanged(sender As Object, e As EventArgs) Handles RepositoryItemComboBox1.EditValueChanged

        ' Year and date values are recompiled only for the global counter type. Other types ignore
        ' the combo change.
        If TipoCampoAttuale = CDati.TipoCampo.ContatoreGlobale Then
            CompilaAnnoData()
        End If

    End Sub

    Private Sub RepositoryItemTextEdit1_EditValueChanged(sender As System.Object, e As System.EventArgs) Handles RepositoryItemTextEdit1.EditValueChanged
        Dim share As String
        Dim Descrizione2 As String
        ' Automatic filling happens only while _Campo.GGUID is empty. Otherwise edits to the
        ' description leave row4 and row2 untouched.
        If _Campo.GGUID = "" Then
            Descrizione2 = CType(CType(sender, TextEdit).EditValue, String)
            row4.Properties.Value = Descrizione2

            ' row2 gets the description after NT.RimpiazzaCaratteriVietati, then lowercased, so it
            ' follows every keystroke of the description.
            share = LCase(NT.RimpiazzaCaratteriVietati(Descrizione2))

            row2.Properties.Value = share
        End If
    End Sub

    Private Sub SimpleButton1_Click(sender As System.Object, e As System.EventArgs) Handles SimpleButton1.Click


        ' The action is chosen by comparing the caption with translated strings. A caption
        ' matching neither does nothing.
        If SimpleButton1.Text = NT.TR("RESET2") Then ' Resetta Campo
            Call ResetCampo()
            Return

        ElseIf SimpleButton1.Text = NT.TR("DELETE") Then
            ' A failed pre-delete check stops here, before the grid, the tables or the flags
            ' change.
            If Not DB.PreEliminaCampo(MMain.NT.Sistema, Riga, Errore) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If
            ' The grid row is removed only when an editor is attached.
            ' BeginDataUpdate/EndDataUpdate hold off view refreshes around the delete.
            If Not IsNothing(EditorCampi) Then
                EditorCampi.CTabella3.VistaGriglia.BeginDataUpdate()
                Riga.Delete()
                EditorCampi.CTabella3.VistaGriglia.EndDataUpdate()
            End If


            ' Base tables are reloaded and a silent sync follows. Errors from either are not
            ' inspected.
            DB.CaricaTabelleBase(MMain.NT.Sistema, Errore)

            FM.SincronizzaSilenzioso()
            ' Both flags are set so the caller treats the deletion as a completed, valid outcome.
            CampoEliminato = True
            CampoCorretto = True

            Me.Close()
            Return

        End If

    End Sub


    Private Sub SimpleButton2_Click(sender As System.Object, e As System.EventArgs) Handles SimpleButton2.Click


        ' Opens the "pfield" help link and shows the error if redirecting fails.
        If Not NT.LinkRedirect("pfield", Errore) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Return
        End If


    End Sub

    Private Sub FCampo_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Types are loaded only when the field has no GGUID. A field that already has one keeps
        ' the type list untouched.
        If Campo.GGUID = "" Then 'chiamata 'dall'editor (comprende anche update)

            CaricaTipologie()

        End If


    End Sub


End Class
