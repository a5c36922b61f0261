' Designer part of a DevExpress form that declares its vertical-grid editor rows, repository
' editors, layout panels and buttons with WithEvents, plus the DataRow, string and CTabella fields
' the form keeps. Its Dispose releases the designer component container before the base form's
' cleanup.
Imports DevExpress.XtraVerticalGrid
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class FTabella
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit dispose (disposing True), not on the
        ' finalizer path, and only when the designer created a container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base dispose runs on both paths, after the container is released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Rows.EditorRow resolves through the XtraVerticalGrid import, and WithEvents lets Handles
    ''' clauses bind to these controls' events.
    ''' </summary>
    Friend WithEvents row22 As Rows.EditorRow
    Friend WithEvents RepositoryItemCheckEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents row23 As Rows.EditorRow
    Friend WithEvents row24 As Rows.EditorRow
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents RepositoryItemComboBox2 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents row25 As Rows.EditorRow
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents SimpleButton2 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents RepositoryItemComboBox4 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents row26 As Rows.EditorRow
    Friend WithEvents row27 As Rows.EditorRow
    Friend WithEvents RepositoryItemHyperLinkEdit14 As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents row28 As Rows.EditorRow
    Friend WithEvents RepositoryItemComboBox5 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents row29 As Rows.EditorRow
    Friend WithEvents row30 As Rows.EditorRow
    Friend WithEvents row31 As Rows.EditorRow
    Friend WithEvents row32 As Rows.EditorRow

    Private _RigaTabella As DataRow
    Private Riga As DataRow
    Private NomeTabellaText As String
    ''' <summary>
    ''' RigaNuova is the only Public field, so code outside the form can read or set it, unlike the
    ''' Private row fields.
    ''' </summary>
    Public RigaNuova As DataRow
    Private TDuplicazione As CTabella
End Class
