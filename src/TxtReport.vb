' Builds a report grid from script calls. ReportTable owns the DataTable Tabella, and each add
' method creates a typed column in it plus a matching column on the grid view VistaGriglia.
' Columns are appended in call order, and the grid is rebound to the table after each addition. A
' fieldname that is already present is ignored, so a repeated call keeps the first column's type
' and settings.
Imports TXTextControl
Imports MoonSharp.Interpreter
Partial Class CLUA
<MoonSharpUserData>
Partial Friend Class ReportTable
	Public Sub New()
		Tabella = New System.Data.DataTable
	End Sub
	''' <summary>
	''' Stores a DateTime and displays it with the standard "g" format, which is short date plus
	''' short time.
	''' </summary>
	Public Sub adddatehourcolumn(ByVal fieldname As String, ByVal caption As String, ByVal width As Int32, ByVal visible As Boolean)
		If Tabella.Columns.Contains(fieldname) = False Then
			Dim Colonna As New DataColumn
			Colonna.ColumnName = fieldname
			Colonna.DataType = System.Type.GetType("System.DateTime")
			Tabella.Columns.Add(Colonna)
			Dim ColonnaGriglia As New DevExpress.XtraGrid.Columns.GridColumn
			ColonnaGriglia.FieldName = fieldname
			ColonnaGriglia.Caption = caption
			' Setting the column count as VisibleIndex places the new column after the existing
			' ones; for example, the third column added gets index 2.
			ColonnaGriglia.VisibleIndex = VistaGriglia.Columns.Count
			ColonnaGriglia.Width = width
			ColonnaGriglia.Visible = visible
			ColonnaGriglia.OptionsColumn.AllowEdit = False
			ColonnaGriglia.AppearanceHeader.Options.UseTextOptions = True
			ColonnaGriglia.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
			ColonnaGriglia.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
			ColonnaGriglia.DisplayFormat.FormatString = "g"
			VistaGriglia.Columns.Add(ColonnaGriglia)
			' Rebinding after each addition lets the grid see the new DataColumn.
			VistaGriglia.GridControl.DataSource = Tabella
		End If
	End Sub
	''' <summary>
	''' Like adddatehourcolumn, but the "t" format shows only the short time; the stored value keeps
	''' its date part.
	''' </summary>
	Public Sub addhourcolumn(ByVal fieldname As String, ByVal caption As String, ByVal width As Int32, ByVal visible As Boolean)
		If Tabella.Columns.Contains(fieldname) = False Then
			Dim Colonna As New DataColumn
			Colonna.ColumnName = fieldname
			Colonna.DataType = System.Type.GetType("System.DateTime")
			Tabella.Columns.Add(Colonna)
			Dim ColonnaGriglia As New DevExpress.XtraGrid.Columns.GridColumn
			ColonnaGriglia.FieldName = fieldname
			ColonnaGriglia.Caption = caption
			ColonnaGriglia.VisibleIndex = VistaGriglia.Columns.Count
			ColonnaGriglia.Width = width
			ColonnaGriglia.Visible = visible
			ColonnaGriglia.OptionsColumn.AllowEdit = False
			ColonnaGriglia.AppearanceHeader.Options.UseTextOptions = True
			ColonnaGriglia.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
			ColonnaGriglia.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
			ColonnaGriglia.DisplayFormat.FormatString = "t"
			VistaGriglia.Columns.Add(ColonnaGriglia)
			VistaGriglia.GridControl.DataSource = Tabella
		End If
	End Sub
	''' <summary>
	''' The "d" format shows only the date, while the time part stays in the stored DateTime.
	''' </summary>
	Public Sub adddatecolumn(ByVal fieldname As String, ByVal caption As String, ByVal width As Int32, ByVal visible As Boolean)
		If Tabella.Columns.Contains(fieldname) = False Then
			Dim Colonna As New DataColumn
			Colonna.ColumnName = fieldname
			Colonna.DataType = System.Type.GetType("System.DateTime")
			Tabella.Columns.Add(Colonna)
			Dim ColonnaGriglia As New DevExpress.XtraGrid.Columns.GridColumn
			ColonnaGriglia.FieldName = fieldname
			ColonnaGriglia.Caption = caption
			ColonnaGriglia.VisibleIndex = VistaGriglia.Columns.Count
			ColonnaGriglia.Width = width
			ColonnaGriglia.Visible = visible
			ColonnaGriglia.OptionsColumn.AllowEdit = False
			ColonnaGriglia.AppearanceHeader.Options.UseTextOptions = True
			ColonnaGriglia.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
			ColonnaGriglia.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
			ColonnaGriglia.DisplayFormat.FormatString = "d"
			VistaGriglia.Columns.Add(ColonnaGriglia)
			VistaGriglia.GridControl.DataSource = Tabella
		End If
	End Sub
	''' <summary>
	''' The column stores Int32 rather than Boolean, so scripts write 1 or 0, which the check editor
	''' maps to checked and unchecked.
	''' </summary>
	Public Sub addcheckcolumn(ByVal fieldname As String, ByVal caption As String, ByVal width As Int32, ByVal visible As Boolean)
		If Tabella.Columns.Contains(fieldname) = False Then
			Dim Colonna As New DataColumn
			Colonna.ColumnName = fieldname
			Colonna.DataType = System.Type.GetType("System.Int32")
			Tabella.Columns.Add(Colonna)
			Dim ColonnaGriglia As New DevExpress.XtraGrid.Columns.GridColumn
			ColonnaGriglia.FieldName = fieldname
			ColonnaGriglia.Caption = caption
			ColonnaGriglia.VisibleIndex = VistaGriglia.Columns.Count
			ColonnaGriglia.Width = width
			ColonnaGriglia.Visible = visible
			ColonnaGriglia.AppearanceHeader.Options.UseTextOptions = True
			ColonnaGriglia.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
			Dim RepositoryCheckBox As New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
			RepositoryCheckBox.ValueChecked = 1
			RepositoryCheckBox.ValueUnchecked = 0
			ColonnaGriglia.ColumnEdit = RepositoryCheckBox
			VistaGriglia.Columns.Add(ColonnaGriglia)
			VistaGriglia.GridControl.DataSource = Tabella
		End If
	End Sub
	''' <summary>
	''' precision sets the decimals of both the currency mask and the calculator editor; for
	''' example, precision 2 gives mask "c2".
	''' </summary>
	Public Sub addcurrencycolumn(ByVal fieldname As String, ByVal caption As String, ByVal width As Int32, ByVal visible As Boolean, ByVal precision As Int32, ByVal sum As Boolean)
		If Tabella.Columns.Contains(fieldname) = False Then
			Dim Colonna As New DataColumn
			Colonna.ColumnName = fieldname
			Colonna.DataType = System.Type.GetType("System.Double")
			Tabella.Columns.Add(Colonna)
			Dim ColonnaGriglia As New DevExpress.XtraGrid.Columns.GridColumn
			ColonnaGriglia.FieldName = fieldname
			ColonnaGriglia.Caption = caption
			ColonnaGriglia.VisibleIndex = VistaGriglia.Columns.Count
			ColonnaGriglia.Width = width
			ColonnaGriglia.Visible = visible
			ColonnaGriglia.OptionsColumn.AllowEdit = False
			ColonnaGriglia.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
			ColonnaGriglia.AppearanceHeader.Options.UseTextOptions = True
			ColonnaGriglia.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
			Dim RepositoryCurrency As New DevExpress.XtraEditors.Repository.RepositoryItemCalcEdit
			RepositoryCurrency.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
			RepositoryCurrency.Mask.EditMask = "c" & precision.ToString
			RepositoryCurrency.Precision = precision
			RepositoryCurrency.Mask.UseMaskAsDisplayFormat = True
			ColonnaGriglia.ColumnEdit = RepositoryCurrency
			VistaGriglia.Columns.Add(ColonnaGriglia)
			' The footer is switched on for the whole view, and the sum reuses the cell mask,
			' giving "{0:c2}" for precision 2.
			If sum = True Then
				VistaGriglia.OptionsView.ShowFooter = True
				ColonnaGriglia.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
				ColonnaGriglia.SummaryItem.FieldName = fieldname
				ColonnaGriglia.SummaryItem.DisplayFormat = "{0:" & RepositoryCurrency.Mask.EditMask & "}"
			End If
			VistaGriglia.GridControl.DataSource = Tabella
		End If
	End Sub
End Class
End Class
