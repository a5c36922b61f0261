' Keeps the fields of the detail's mobile sections aligned and the overall layout recalculated.
' Resize notifications from the four fixed section controls trigger RicalcolaLayout. A tab change
' realigns only the section, or the upper and lower sections of a table, found on the newly
' selected page. RiallineaCampi realigns every section in Sezioni before recalculating the layout.
Option Strict On
Option Explicit On
Imports DevExpress.XtraReports.UI

Partial Class CEDettaglioMobile
    Inherits System.Windows.Forms.UserControl

    Public Enum TipoVisualizzazione
        Base
        Windows
        Web
        Telefono
        Tablet
        SCHEMA
        MultipleDetails
    End Enum

    ''' <summary>
    ''' One handler serves all four section controls; the Schema argument is ignored and the whole
    ''' layout is recalculated.
    ''' </summary>
    Private Sub CeSchemaMobile1_RidimensionatoSchema(ByVal Schema As CESezioneMobile) Handles CeSchemaMobile1.RidimensionatoSchema,
        CeSchemaMobile2.RidimensionatoSchema, CeSchemaMobile3.RidimensionatoSchema,
        CeSchemaMobile4.RidimensionatoSchema
        RicalcolaLayout()
    End Sub


    Private Sub ContenitoreTAB_SelectedPageChanged(sender As Object, e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles ContenitoreTAB.SelectedPageChanged
        ' Only the first child of the selected page decides the branch, so the page must hold at
        ' least one control.
        Dim Controllo As Object = ContenitoreTAB.SelectedTabPage.Controls(0)
        If TypeOf Controllo Is CESezioneMobile Then
            Dim Schema As CESezioneMobile
            Schema = CType(ContenitoreTAB.SelectedTabPage.Controls(0), CESezioneMobile)
            Schema.AllineaCampi()
        ElseIf TypeOf Controllo Is CESezioneTabella Then
            Dim Scheda As CESezioneTabella
            Scheda = CType(ContenitoreTAB.SelectedTabPage.Controls(0), CESezioneTabella)
            Scheda.SchemaSuperiore.AllineaCampi()
            Scheda.SchemaInferiore.AllineaCampi()
        Else
            ' A page holding neither section type falls back to realigning all four fixed
            ' sections, and only this branch also recalculates the layout.
            CeSchemaMobile1.AllineaCampi()
            CeSchemaMobile2.AllineaCampi()
            CeSchemaMobile3.AllineaCampi()
            CeSchemaMobile4.AllineaCampi()
            RicalcolaLayout()
        End If
    End Sub

    Public Sub RiallineaCampi()
        Dim Schema As CESezioneMobile

        For Each Schema In Sezioni
            Schema.AllineaCampi()
        Next

        ' The layout is recalculated once, after every section has run AllineaCampi and set its
        ' own panel height.
        RicalcolaLayout()
    End Sub
End Class
