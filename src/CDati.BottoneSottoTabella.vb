' Handles presses on the buttons of a ButtonEdit that links a field to a sub-table, hosted in a
' CSottoTabella control, a VGridControl row or a GridControl cell. Button 0 toggles the
' sub-table's popup under the editor. Button 1 opens the linked record in a modal FDettaglioA
' form. Button 2 opens the same form for a new record, prefilled from the ABBINEW mappings. After
' either form closes, the sub-table is reloaded and the row with the returned gguid goes through
' SelezionataRiga. Handlers come from the shared SottoTabelle collection, keyed by the host's
' Chiave or the column editor's Tag, and each gets PreControllo before use.
Imports DevExpress.Utils
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraCharts
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Container
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraRichEdit.Model
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraVerticalGrid.ViewInfo
Imports Newtonsoft.Json.Linq
Imports Ionic.Zip
Imports System.Runtime.InteropServices

Partial Class CDati

	''' <summary>
	''' The sender must be a ButtonEdit. Its Parent picks the context, and the three TypeOf checks
	''' in each case are separate Ifs, so only the one matching the parent type runs.
	''' </summary>
	Public Sub BottoneRigaSottoTabella(ByVal sender As Object, ByVal e As ButtonPressedEventArgs)

		Try
			Dim btb As ButtonEdit = sender
			' Index 0 toggles the popup, 1 opens the linked record and 2 creates a new one. Any
			' other index does nothing.
			Dim tastoindex As Integer = e.Button.Index
			Dim guid As String
			Select Case tastoindex
				Case 1
					' guid stays empty unless a context supplies one, which the exit check below
					' relies on.
					guid = ""
					Dim ccc As CBOXSottoTabella = Nothing
					Dim PADRE = btb.Parent
					If TypeOf PADRE Is CSottoTabella Then
						Dim Sottotabella As CSottoTabella = CType(PADRE, CSottoTabella)
						ccc = SottoTabelle(Sottotabella.Chiave)
						ccc.PreControllo()
						' The linked record's guid sits in a companion field named "gguid_" plus
						' the field name, so field Cliente reads gguid_Cliente.
						guid = CStr(Sottotabella.ElencoCampi("gguid_" + Sottotabella.Campo.NomeCampo)(False))
						SottoTabelle(Sottotabella.Chiave).AggiornaSottoTabella(Sottotabella.ElencoCampi)

					End If
					If TypeOf PADRE Is VGridControl Then
						' The focused row's Tag carries the CRigaVerticale that describes the
						' field in this row.
						Dim ControlloInRiga As CRigaVerticale = DirectCast(CType(PADRE, VGridControl).FocusedRow.Tag, CRigaVerticale)
						ccc = SottoTabelle(ControlloInRiga.Chiave)
						ccc.PreControllo()
						guid = CStr(ControlloInRiga.ElencoCampi("gguid_" + ControlloInRiga.Campo.NomeCampo)(False))
					End If
					If TypeOf PADRE Is DevExpress.XtraGrid.GridControl Then
						Dim vis As GridView = CType(CType(PADRE, DevExpress.XtraGrid.GridControl).MainView, GridView)
						Dim Editor As RepositoryItemButtonEdit = CType(vis.FocusedColumn.ColumnEdit, RepositoryItemButtonEdit)
						Dim vgi As GridViewInfo = CType(vis.GetViewInfo, GridViewInfo)
						' In a grid, the column's repository editor Tag is the key into
						' SottoTabelle.
						ccc = SottoTabelle(Editor.Tag)
						ccc.PreControllo()
						Dim Riga As DataRow = vis.GetDataRow(vis.FocusedRowHandle)
						ccc.RigaAttuale = Riga
						' With no focused data row, or a DBNull companion column, guid stays empty
						' and the handler exits below.
						If Not IsNothing(Riga) AndAlso Not IsDBNull(Riga.Item("gguid_" + vis.FocusedColumn.FieldName)) Then
							guid = CStr(Riga.Item("gguid_" + vis.FocusedColumn.FieldName))
						End If
					End If
					' Both an empty guid and an unrecognised parent (ccc still Nothing) end the
					' handler before any form is built.
					If guid = "" Or IsNothing(ccc) Then Exit Sub
					Dim TabellaDB As CTabellaDB = CreaCTabellaDB(NT.Sistema, ccc.NomeTabella)
					Dim Dettaglio As New CDettaglioMobile
					Dim FORMD As FDettaglioA
					FORMD = New FDettaglioA(TabellaDB.NomeTabella)
					FORMD.Controls.Add(Dettaglio)
					Dettaglio.Aggancio = DockStyle.Fill
					Dettaglio.FORMD = FORMD
					Dettaglio.TabellaDB = TabellaDB
					' The detail control receives the guid of the record to show. Case 2 assigns
					' none.
					Dettaglio.GGUID = guid
					FORMD.ShowDialog()
					' GGUID is read before FORMD.Dispose, which also disposes the docked Dettaglio
					' child.
					Dim GuidDettaglio As String = Dettaglio.GGUID
					FORMD.Dispose()
					ccc.AggiornaSottoTabella(True)
					' Reloads the sub-table and finds the record by gguid. For GuidDettaglio
					' "ab12" the filter is gguid='ab12'.
					Dim selez() As DataRow = CType(ccc.Griglia.DataSource, DataTable).Select("gguid='" + GuidDettaglio + "'")
					If selez.Count > 0 Then
						' CampiFatti is emptied right before SelezionataRiga applies the ABBI
						' mappings from the matched row.
						ccc.CampiFatti.Clear()
						ccc.SelezionataRiga(selez(0), CType(ccc.Campo.Parametri("ABBI"), JArray), CType(ccc.Griglia.DataSource, DataTable), True, True)
					End If
					' Both grid views repaint their focused row so they show the values just
					' written.
					ccc.VistaGriglia.RefreshRow(ccc.VistaGriglia.FocusedRowHandle)
					ccc.VistaGriglia2.RefreshRow(ccc.VistaGriglia2.FocusedRowHandle)
				Case 2
					' Maps target field names to the values that prefill the new record.
					Dim NuovoValore As New Dictionary(Of String, Object)
					Dim PADRE = btb.Parent
					Dim ccc As CBOXSottoTabella = Nothing
					If TypeOf PADRE Is CSottoTabella Then
						Dim Sottotabella As CSottoTabella = CType(PADRE, CSottoTabella)
						ccc = SottoTabelle(Sottotabella.Chiave)
						ccc.PreControllo()
						' Mappings are read only when the CSottoTabella has a Dettaglio and
						' ABBINEW is a JArray.
						If ccc.Campo.Parametri.ContainsKey("ABBINEW") And Not IsNothing(Sottotabella.Dettaglio) Then
							If TypeOf ccc.Campo.Parametri("ABBINEW") Is JArray Then
								Dim abbinamenti As JArray = CType(ccc.Campo.Parametri("ABBINEW"), JArray)
								' First pass, validation only. Every entry with OBL = 1 needs its
								' FROM field to exist and be filled, otherwise the error shows on
								' the detail and the form never opens.
								For Each abbinea As JObject In abbinamenti
									If CType(abbinea.Item("OBL"), Integer) = 1 Then
										Dim campoftab As String = NT.NPAR(abbinea.Item("FROM").ToString)
										If Not Sottotabella.Dettaglio.ElencoCampi.ContainsKey(campoftab) Then
											Sottotabella.Dettaglio.VisualizzaErrore(NT.TR("NOVALUETOPROCEED") & " " & abbinea.Item("FROM").ToString)
											Exit Sub
										End If
										If Not ObbligatorioCompilatoCampo(Sottotabella.Dettaglio.ElencoCampi(campoftab)) Then
											Sottotabella.Dettaglio.VisualizzaErrore(NT.TR("FIELDNOCOMP") & " " & "(" & NT.TRD(Sottotabella.Dettaglio.ElencoCampi(campoftab).EtichettaCampo) & ")")
											Exit Sub
										End If
									End If
								Next

								' Second pass copies the values. For {"FROM":"Cod","TO":"CodCli"}
								' NuovoValore("CodCli") takes Cod's value. Entries with an empty
								' FROM or TO, or a FROM not among the fields, are skipped, and the
								' first entry for a given TO wins.
								For Each abbinea As JObject In abbinamenti
									If abbinea.Item("FROM").ToString <> "" And abbinea.Item("TO").ToString <> "" Then
										Dim campoftab As String = NT.NPAR(abbinea.Item("FROM").ToString)
										Dim campottab As String = NT.NPAR(abbinea.Item("TO").ToString)
										If Not NuovoValore.ContainsKey(campottab) AndAlso Sottotabella.Dettaglio.ElencoCampi.ContainsKey(campoftab) Then
											NuovoValore.Add(campottab, Sottotabella.Dettaglio.ElencoCampi(campoftab)(False))
										End If
									End If
								Next
							End If

						End If
					End If
					If TypeOf PADRE Is VGridControl Then
						Dim ControlloInRiga As CRigaVerticale = DirectCast(CType(PADRE, VGridControl).FocusedRow.Tag, CRigaVerticale)
						ccc = SottoTabelle(ControlloInRiga.Chiave)
						ccc.PreControllo()
						' Same two passes as above, with the VGrid row's Dettaglio as source and
						' error target.
						If ccc.Campo.Parametri.ContainsKey("ABBINEW") And Not IsNothing(ControlloInRiga.Dettaglio) Then
							If TypeOf ccc.Campo.Parametri("ABBINEW") Is JArray Then
								Dim abbinamenti As JArray = CType(ccc.Campo.Parametri("ABBINEW"), JArray)
								For Each abbinea As JObject In abbinamenti
									If CType(abbinea.Item("OBL"), Integer) = 1 Then
										Dim campoftab As String = NT.NPAR(abbinea.Item("FROM").ToString)
										If Not ControlloInRiga.Dettaglio.ElencoCampi.ContainsKey(campoftab) Then
											ControlloInRiga.Dettaglio.VisualizzaErrore(NT.TR("NOVALUETOPROCEED") & " " & abbinea.Item("FROM").ToString)
											Exit Sub
										End If
										If Not ObbligatorioCompilatoCampo(ControlloInRiga.Dettaglio.ElencoCampi(campoftab)) Then
											ControlloInRiga.Dettaglio.VisualizzaErrore(NT.TR("FIELDNOCOMP") & " " & "(" & NT.TRD(ControlloInRiga.Dettaglio.ElencoCampi(campoftab).EtichettaCampo) & ")")
											Exit Sub
										End If
									End If
								Next

								For Each abbinea As JObject In abbinamenti
									If abbinea.Item("FROM").ToString <> "" And abbinea.Item("TO").ToString <> "" Then
										Dim campoftab As String = NT.NPAR(abbinea.Item("FROM").ToString)
										Dim campottab As String = NT.NPAR(abbinea.Item("TO").ToString)
										If Not NuovoValore.ContainsKey(campottab) AndAlso ControlloInRiga.Dettaglio.ElencoCampi.ContainsKey(campoftab) Then
											NuovoValore.Add(campottab, ControlloInRiga.Dettaglio.ElencoCampi(campoftab)(False))
										End If
									End If
								Next
							End If

						End If
					End If
					If TypeOf PADRE Is DevExpress.XtraGrid.GridControl Then
						Dim vis As GridView = CType(CType(PADRE, DevExpress.XtraGrid.GridControl).MainView, GridView)
						Dim Editor As RepositoryItemButtonEdit = CType(vis.FocusedColumn.ColumnEdit, RepositoryItemButtonEdit)
						Dim vgi As GridViewInfo = CType(vis.GetViewInfo, GridViewInfo)
						ccc = SottoTabelle(Editor.Tag)
						ccc.PreControllo()
						Dim Riga As DataRow = vis.GetDataRow(vis.FocusedRowHandle)
						ccc.RigaAttuale = Riga
						' The grid context reads the focused DataRow's columns instead of field
						' controls and reports errors through FM.
						If ccc.Campo.Parametri.ContainsKey("ABBINEW") AndAlso TypeOf ccc.Campo.Parametri("ABBINEW") Is JArray Then
							Dim abbinamenti As JArray = CType(ccc.Campo.Parametri("ABBINEW"), JArray)
							For Each abbinea As JObject In abbinamenti
								If CType(abbinea.Item("OBL"), Integer) = 1 Then
									Dim campoftab As String = NT.NPAR(abbinea.Item("FROM").ToString)
									If Not Riga.Table.Columns.Contains(campoftab) Then
										FM.VisualizzaErrore(NT.TR("NOVALUETOPROCEED") & " " & abbinea.Item("FROM").ToString)
										Exit Sub
									End If
									If Not ObbligatorioCompilatoRiga(Riga.Table.Columns(campoftab), Riga(campoftab)) Then
										' Unlike the other contexts, the message shows the raw
										' column name in brackets, not a translated label.
										FM.VisualizzaErrore(NT.TR("FIELDNOCOMP") & " " & "[" & campoftab & "]")
										Exit Sub
									End If
								End If
							Next


							For Each abbinea As JObject In abbinamenti
								If abbinea.Item("FROM").ToString <> "" And abbinea.Item("TO").ToString <> "" Then
									Dim campoftab As String = NT.NPAR(abbinea.Item("FROM").ToString)
									Dim campottab As String = NT.NPAR(abbinea.Item("TO").ToString)
									If Not NuovoValore.ContainsKey(campottab) AndAlso Riga.Table.Columns.Contains(campoftab) Then
										' The raw cell value is copied, and it can be DBNull.
										NuovoValore.Add(campottab, Riga(campoftab))
									End If
								End If
							Next
						End If
					End If

					Dim TabellaDB As CTabellaDB = CreaCTabellaDB(NT.Sistema, ccc.NomeTabella)
					Dim Dettaglio As New CDettaglioMobile
					Dim FORMD As FDettaglioA
					FORMD = New FDettaglioA(TabellaDB.NomeTabella)
					FORMD.Controls.Add(Dettaglio)
					Dettaglio.Aggancio = DockStyle.Fill
					Dettaglio.FORMD = FORMD
					Dettaglio.TabellaDB = TabellaDB
					' Setting the new-record label without a GGUID is what separates this form
					' from case 1's.
					Dettaglio.Etichetta = TabellaDB.EtichettaNuovo
					' Each prefilled value goes to the field and, if present, to its editor
					' control. Keys the detail lacks are ignored.
					For Each del As String In NuovoValore.Keys

						If Dettaglio.ElencoCampi.ContainsKey(del) Then
							Dettaglio.ElencoCampi(del)(True) = NuovoValore(del)
							If Not IsNothing(Dettaglio.ElencoCampi(del).Controllo) Then
								Dettaglio.ElencoCampi(del).Controllo(True) = NuovoValore(del)
							End If
						End If
					Next

					FORMD.ShowDialog()
					Dim GuidDettaglio As String = Dettaglio.GGUID
					FORMD.Dispose()
					' An empty GGUID after closing ends the handler without reloading or
					' reselecting.
					If GuidDettaglio = "" Then Exit Sub
					ccc.AggiornaSottoTabella(True)
					Dim selez() As DataRow = CType(ccc.Griglia.DataSource, DataTable).Select("gguid='" + GuidDettaglio + "'")
					If selez.Count > 0 Then
						ccc.CampiFatti.Clear()
						ccc.SelezionataRiga(selez(0), CType(ccc.Campo.Parametri("ABBI"), JArray), CType(ccc.Griglia.DataSource, DataTable), True, True)
					End If
					ccc.VistaGriglia.RefreshRow(ccc.VistaGriglia.FocusedRowHandle)
					ccc.VistaGriglia2.RefreshRow(ccc.VistaGriglia2.FocusedRowHandle)
				Case 0
					Dim PADRE = btb.Parent
					If TypeOf PADRE Is VGridControl Then
						Dim ControlloInRiga As CRigaVerticale
						ControlloInRiga = DirectCast(CType(PADRE, VGridControl).FocusedRow.Tag, CRigaVerticale)

						' Keys missing from SottoTabelle are ignored here, unlike cases 1 and 2.
						If SottoTabelle.ContainsKey(ControlloInRiga.Chiave) Then
							SottoTabelle(ControlloInRiga.Chiave).PreControllo()
							' Pressing again while the popup is open closes it. Otherwise it is
							' set up and shown.
							If SottoTabelle(ControlloInRiga.Chiave).Contenitore.Visible Then
								SottoTabelle(ControlloInRiga.Chiave).Contenitore.Close()
							Else
								Dim vvv As VGridControl
								vvv = CType(PADRE, VGridControl)
								SottoTabelle(ControlloInRiga.Chiave).ControlloPadre = ControlloInRiga
								SottoTabelle(ControlloInRiga.Chiave).Dettaglio = ControlloInRiga.Dettaglio
								' TabellaPadre is cleared because the parent here is a field row,
								' not a grid view.
								SottoTabelle(ControlloInRiga.Chiave).TabellaPadre = Nothing
								SottoTabelle(ControlloInRiga.Chiave).XtraTabControl1.SelectedTabPage = SottoTabelle(ControlloInRiga.Chiave).XtraTabPage1
								' Every opening starts on the first tab with the filter reset,
								' then loads data for the current field values.
								SottoTabelle(ControlloInRiga.Chiave).AzzeraFiltro(True)
								SottoTabelle(ControlloInRiga.Chiave).AggiornaSottoTabella(ControlloInRiga.ElencoCampi)
								' Looks for the focused row's on-screen rectangle and falls back
								' to the first visible row. This needs at least one row view info.
								Dim vgi As RowViewInfoReadOnlyCollection = vvv.ViewInfo.RowsViewInfo
								Dim roc As Rectangle = vgi.Item(0).RowRect
								For Each r In vgi
									If r.Row.Equals(vvv.FocusedRow) Then
										roc = r.RowRect
										Exit For
									End If
								Next

								' The row's bottom-left corner is converted to screen coordinates
								' to anchor the popup.
								SottoTabelle(ControlloInRiga.Chiave).Contenitore.Show(vvv.PointToScreen(New Point(roc.Left, roc.Bottom)))

								SottoTabelle(ControlloInRiga.Chiave).TextEdit1.Focus()
							End If
						End If
					End If
					If TypeOf PADRE Is CSottoTabella Then
						Dim SottoTabella As CSottoTabella = CType(PADRE, CSottoTabella)
						If SottoTabelle.ContainsKey(SottoTabella.Chiave) Then
							SottoTabelle(SottoTabella.Chiave).PreControllo()
							If SottoTabelle(SottoTabella.Chiave).Contenitore.Visible Then
								SottoTabelle(SottoTabella.Chiave).Contenitore.Close()
							Else
								SottoTabelle(SottoTabella.Chiave).ControlloPadre = SottoTabella
								SottoTabelle(SottoTabella.Chiave).XtraTabControl1.SelectedTabPage = SottoTabelle(SottoTabella.Chiave).XtraTabPage1
								SottoTabelle(SottoTabella.Chiave).AzzeraFiltro(True)
								SottoTabelle(SottoTabella.Chiave).AggiornaSottoTabella(SottoTabella.ElencoCampi)
								' Point (0, TextEdit1.Height) is the editor's bottom-left corner,
								' so the popup opens just beneath it.
								SottoTabelle(SottoTabella.Chiave).Contenitore.Show(SottoTabella.TextEdit1.PointToScreen(New Point(0, SottoTabella.TextEdit1.Height)))

								SottoTabelle(SottoTabella.Chiave).TextEdit1.Focus()
							End If
						End If
					End If
					If TypeOf PADRE Is DevExpress.XtraGrid.GridControl Then
						Dim g As DevExpress.XtraGrid.GridControl = DirectCast(PADRE, DevExpress.XtraGrid.GridControl)
						Dim vis As GridView = CType(g.MainView, GridView)
						Dim Editor As RepositoryItemButtonEdit = CType(vis.FocusedColumn.ColumnEdit, RepositoryItemButtonEdit)
						Dim vgi As GridViewInfo = CType(vis.GetViewInfo, GridViewInfo)
						' The grid branch has no close toggle: a visible popup is left as is,
						' though TabellaPadre is still reassigned.
						If SottoTabelle.ContainsKey(Editor.Tag) Then
							SottoTabelle(Editor.Tag).PreControllo()
							SottoTabelle(Editor.Tag).TabellaPadre = vis.Tag
							If Not SottoTabelle(Editor.Tag).Contenitore.Visible Then
								SottoTabelle(Editor.Tag).XtraTabControl1.SelectedTabPage = SottoTabelle(Editor.Tag).XtraTabPage1
								' The focused DataRow becomes both RigaAttuale and the source for
								' AggiornaSottoTabella.
								SottoTabelle(Editor.Tag).RigaAttuale = vis.GetDataRow(vis.FocusedRowHandle)
								SottoTabelle(Editor.Tag).AzzeraFiltro(True)
								SottoTabelle(Editor.Tag).AggiornaSottoTabella(SottoTabelle(Editor.Tag).RigaAttuale)
								' The popup is anchored at the bottom-left of the focused cell's
								' bounds.
								Dim roc As Rectangle = vgi.GetGridCellInfo(vis.FocusedRowHandle, vis.FocusedColumn).Bounds
								SottoTabelle(Editor.Tag).Contenitore.Show(g.PointToScreen(New Point(roc.Left, roc.Bottom)))
							End If
						End If
					End If
			End Select


		Catch ex As Exception
			' Every failure in this handler is recorded under code E403 with the exception text,
			' which is also shown to the user.
			Errore.CodiceErrore = "E403"
			Errore.MessaggioErrore = ex.Message
			FM.VisualizzaErrore(ex.Message)
		End Try
	End Sub

End Class
