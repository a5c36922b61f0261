' Highlights syntax in the three script editors and fills each editor's command panel from a JSON
' glossary of Lua objects. The TextChanged handlers restyle only the edited range and set MODATT.
' ComandiLua loads the glossary once into NT, walks its "objects" array for every editor parameter
' set, and hands each entry to AggiungiOggetto. The String overload of AggiungiOggetto adds one
' named object from the same cached glossary.
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraEditors
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraTab
Imports FastColoredTextBoxNS
Imports MoonSharp.Interpreter
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Class FReportScript
    Inherits DevExpress.XtraEditors.XtraForm


#Region " Sub-routine Variabili "

#End Region


    ''' <summary>
    ''' Restyles only e.ChangedRange. Letters wrapped in asterisks, such as *abc*, get style 2. Each
    ''' name in nomioggetti1, matched as a whole word and ignoring case, gets style 3. MODATT is set
    ''' on every edit.
    ''' </summary>
    Private Sub RC1_TextChanged(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs) Handles RC1.TextChanged
        e.ChangedRange.SetStyle(RC1.Styles(2), "\*[a-z]+\*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        For Each sm As String In nomioggetti1
            e.ChangedRange.SetStyle(RC1.Styles(3), "\b" & sm & "\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Next
        MODATT = True
    End Sub

    ''' <summary>
    ''' Same highlighting as RC1, with names from nomioggetti2.
    ''' </summary>
    Private Sub RC2_TextChanged(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs) Handles RC2.TextChanged
        e.ChangedRange.SetStyle(RC2.Styles(2), "\*[a-z]+\*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        For Each sm As String In nomioggetti2
            e.ChangedRange.SetStyle(RC2.Styles(3), "\b" & sm & "\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Next
        MODATT = True
    End Sub

    ''' <summary>
    ''' Same highlighting as RC1, with names from nomioggetti3.
    ''' </summary>
    Private Sub RC3_TextChanged(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs) Handles RC3.TextChanged
        e.ChangedRange.SetStyle(RC3.Styles(2), "\*[a-z]+\*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        For Each sm As String In nomioggetti3
            e.ChangedRange.SetStyle(RC3.Styles(3), "\b" & sm & "\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Next
        MODATT = True
    End Sub

    ''' <summary>
    ''' Each element of oggetti is an eight-item array read by position: accordion, command list,
    ''' object names, layout table, scroll container, object label, method label and help controls.
    ''' </summary>
    Private Sub ComandiLua(oggetti As List(Of Object()))

        ' Objects named here get Classe True; every other glossary object gets False.
        Dim istruzioni As New List(Of String)
        istruzioni.Add("program")
        istruzioni.Add("database")
        istruzioni.Add("utility")
        istruzioni.Add("output")
        istruzioni.Add("errorn")
        istruzioni.Add("reporttable")
        istruzioni.Add("filtertable")

        ' Objects named here are skipped entirely.
        Dim istruzioni1 As New List(Of String)
        istruzioni1.Add("datalist")


        ' The glossary is parsed once and cached in NT, so repeated calls reuse it.
        If IsNothing(NT.GlossarioComandiLUA) Then
            NT.GlossarioComandiLUA = JsonConvert.DeserializeObject(Of JObject)(My.Resources.Resources.glossario_zenrerex_lua)
        End If

        For Each parameters() As Object In oggetti

            Dim Acc As AccordionControl = parameters(0)
            Dim ListaCom As FEditorScriptLUA.CListaComandi = parameters(1)
            Dim NomiOggetti As List(Of String) = parameters(2)
            Dim TableLayout As TableLayoutPanel = parameters(3)
            Dim ConteinerLayout As XtraScrollableControl = parameters(4)
            Dim EtichettaOggetto As Label = parameters(5)
            Dim EtichettaMetodo As Label = parameters(6)
            Dim ControlsHelp As List(Of Control) = parameters(7)

            For Each odi As JObject In NT.GlossarioComandiLUA("objects")
                ' This name check is case-sensitive, unlike the String overload below.
                If Not istruzioni1.Contains(odi("name").ToString) Then
                    AggiungiOggetto(odi, Acc, NomiOggetti, ListaCom, TableLayout, ConteinerLayout, EtichettaOggetto, EtichettaMetodo, ControlsHelp, istruzioni.Contains(odi("name").ToString))
                End If
            Next

        Next

        ' Tables load only when NT.Sistema is set; fragments always load.
        If Not IsNothing(NT.Sistema) Then
            CaricaTabelle()
        End If
        CaricaFrammenti()

    End Sub

    Public Sub AggiungiOggetto(Oggetto As String, Acco As AccordionControl, NomiOggetti As List(Of String), ListaComandi As FEditorScriptLUA.CListaComandi,
                               TLayout As TableLayoutPanel, Contenitore As XtraScrollableControl, Etichetta_Oggetto As Label, Etichetta_Metodo As Label,
                               ControlliHelp As List(Of Control), Classe As Boolean)

        If IsNothing(NT.GlossarioComandiLUA) Then
            NT.GlossarioComandiLUA = JsonConvert.DeserializeObject(Of JObject)(My.Resources.Resources.glossario_zenrerex_lua)
        End If

        ' Every case-insensitive match is added with Classe True, so a duplicate name is added
        ' twice and an unknown name adds nothing.
        For Each odi As JObject In NT.GlossarioComandiLUA("objects")
            If LCase(odi("name").ToString) = LCase(Oggetto) Then
                AggiungiOggetto(odi, Acco, NomiOggetti, ListaComandi, TLayout, Contenitore, Etichetta_Oggetto, Etichetta_Metodo, ControlliHelp, True)
            End If
        Next

    End Sub

End Class
