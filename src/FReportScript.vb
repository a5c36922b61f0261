' Declares the controls and fields of a DevExpress form, and frees the form's component container
' when the form is disposed. Controls are Friend WithEvents fields, so methods of this partial
' class can subscribe to their events with Handles clauses. The script-editing fields come in
' three parallel sets, numbered 1 to 3: an autocomplete menu, two labels and a command list in
' each.
Imports System.Data.SqlClient
Imports FastColoredTextBoxNS
Imports System.ComponentModel
Imports System.Threading
Imports MoonSharp.Interpreter
Imports System.Timers
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraBars

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FReportScript
    Inherits DevExpress.XtraEditors.XtraForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend lets code elsewhere in the assembly reach these controls. WithEvents rewires any
    ''' Handles subscriptions whenever a field is reassigned.
    ''' </summary>
    Friend WithEvents PM As DevExpress.XtraBars.PopupMenu
    Friend WithEvents SimpleButton5 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XtraTabPage5 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents Csql1 As CSQL
    Friend WithEvents ContenitoreTAB As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage6 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents AccordionControl1 As DevExpress.XtraBars.Navigation.AccordionControl
    Friend WithEvents XtraTabPage7 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents AccordionControl4 As DevExpress.XtraBars.Navigation.AccordionControl
    Friend WithEvents XtraTabPage8 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents AccordionControl5 As DevExpress.XtraBars.Navigation.AccordionControl
    Friend WithEvents XtraTabControl2 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage9 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage10 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents AccordionControl7 As DevExpress.XtraBars.Navigation.AccordionControl
    Friend WithEvents XtraTabPage11 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents AccordionControl8 As DevExpress.XtraBars.Navigation.AccordionControl
    Friend WithEvents XtraTabControl3 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage12 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage13 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents AccordionControl9 As DevExpress.XtraBars.Navigation.AccordionControl
    Friend WithEvents XtraTabPage14 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents AccordionControl10 As DevExpress.XtraBars.Navigation.AccordionControl
    Friend WithEvents TableLayoutPanel15 As TableLayoutPanel
    Friend WithEvents Contenitore1 As DevExpress.XtraEditors.XtraScrollableControl
    Friend WithEvents TileNavPane6 As DevExpress.XtraBars.Navigation.TileNavPane
    Friend WithEvents NavButton11 As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents TableLayoutPanel16 As TableLayoutPanel
    Friend WithEvents Contenitore2 As DevExpress.XtraEditors.XtraScrollableControl
    Friend WithEvents TileNavPane7 As DevExpress.XtraBars.Navigation.TileNavPane
    Friend WithEvents NavButton15 As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents TableLayoutPanel17 As TableLayoutPanel
    Friend WithEvents Contenitore3 As DevExpress.XtraEditors.XtraScrollableControl
    Friend WithEvents TileNavPane8 As DevExpress.XtraBars.Navigation.TileNavPane
    Friend WithEvents NavButton16 As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents NavButton18 As DevExpress.XtraBars.Navigation.NavButton

    ''' <summary>
    ''' Dim at class level is Private. The field stays Nothing until it is assigned, so code that
    ''' reads it must allow for that.
    ''' </summary>
    Dim _riga As DataRow




    ''' <summary>
    ''' AutocompleteMenu comes from the imported FastColoredTextBoxNS namespace. None of the three
    ''' menus is created in these declarations, so each is Nothing until set.
    ''' </summary>
    Private popmenu1 As AutocompleteMenu
    Private popmenu2 As AutocompleteMenu
    Private popmenu3 As AutocompleteMenu
    ''' <summary>
    ''' In VB, the list "A, B As Label" gives both names the type Label.
    ''' </summary>
    Private Etichetta_Oggetto1, Etichetta_Metodo1 As Label
    Private Etichetta_Oggetto2, Etichetta_Metodo2 As Label
    Private Etichetta_Oggetto3, Etichetta_Metodo3 As Label
    ''' <summary>
    ''' CListaComandi is a type nested in FEditorScriptLUA. Like the menus, all three lists start as
    ''' Nothing.
    ''' </summary>
    Private listacomandi1, listacomandi2, listacomandi3 As FEditorScriptLUA.CListaComandi

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is Nothing when the designer added no container components, so the check
        ' avoids a NullReferenceException. disposing is False on the finalizer path, where managed
        ' objects must not be touched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths so that XtraForm releases its own resources.
        MyBase.Dispose(disposing)
    End Sub

End Class
