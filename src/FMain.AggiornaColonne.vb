' Keeps every open tab of the main form in step after data or table structure changes elsewhere.
' Each public function walks the tab pages of ContenitoreTAB in order and looks at the first
' control of each page. It dispatches on that control's concrete page type: views, web views,
' registry grids and dashboards, plus non-page controls whose Tag carries a section. All three
' functions reset the caller's error object first, stop at the first exception and return False
' with a function-specific code. Tabs handled before a failure keep their changes.
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Card
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraTab
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraTreeList
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports DevExpress.XtraGauges.Core.Model

Partial Class FMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Reflects the deletion of one record identified by Dettaglio.GGUID in every open page that
    ''' may show it. It returns True when the whole walk finishes without an exception.
    ''' </summary>
    Public Function EliminaDaAnagrafiche(Dettaglio As Zenrerex.IDettaglio, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            For Each TabOriginale As XtraTabPage In ContenitoreTAB.TabPages
                ' Pages with no controls, or whose first control is not an IPagina, are skipped
                ' silently.
                If TabOriginale.Controls.Count > 0 AndAlso TypeOf TabOriginale.Controls(0) Is IPagina Then
                    Dim Pag As IPagina = TabOriginale.Controls(0)
                    If TypeOf Pag Is CVista Then
                        Dim Pag1 As CVista = Pag
                        ' A view is refreshed only when its table list contains the detail's table
                        ' name exactly, since Contains is case-sensitive here.
                        If Pag1.ElencoTabelle.Contains(Dettaglio.NomeTabella) Then
                            Pag1.Aggiorna(Dettaglio.NomeTabella)
                        End If
                    End If
                    ' Web views are refreshed for any table name, with no membership check.
                    If TypeOf Pag Is CWebView Then
                        Dim Pag1 As CWebView = Pag
                        Pag1.Aggiorna(Dettaglio.NomeTabella)
                    End If
                    If TypeOf Pag Is CAnagrafica Then
                        Dim pag1 As CAnagrafica = Pag
                        Dim righe() As DataRow
                        ' The filter string is built by concatenating the GGUID into a quoted
                        ' literal, so it matches rows whose gguid column equals that text. For
                        ' example, GGUID abc gives gguid='abc'.
                        righe = CType(pag1.Tabella.Griglia.DataSource, DataTable).Select("gguid='" & Dettaglio.GGUID & "'")
                        If righe.Count > 0 Then
                            ' Wrapping the removals in BeginDataUpdate/EndDataUpdate makes the
                            ' grid refresh once instead of once per removed row.
                            pag1.Tabella.VistaGriglia.BeginDataUpdate()
                            For Each Riga As DataRow In righe
                                Try
                                    ' A row that cannot be removed is skipped without stopping the
                                    ' other removals or reaching the outer error code.
                                    pag1.Tabella.TabellaDati.Rows.Remove(Riga)
                                Catch ex As Exception

                                End Try
                            Next
                            pag1.Tabella.VistaGriglia.EndDataUpdate()
                        End If
                        ' Map and agenda modules show the same data in a second form, so they are
                        ' rebuilt after the grid rows change.
                        If pag1.VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Mappa Then
                            pag1.AggiornaMappa()
                        End If
                        If pag1.VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Agenda Then
                            pag1.AggiornaAgenda()
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E105"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Adds or removes the grid column for field NomeCampo in every registry page whose module
    ''' table is NomeTabella. It also refreshes related views and web views first. Elimina chooses
    ''' removal; otherwise the column is added when it is missing.
    ''' </summary>
    Public Function AggiornaColonne(NomeTabella As String, NomeCampo As String, Elimina As Boolean, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            For Each TabOriginale As XtraTabPage In ContenitoreTAB.TabPages
                If TabOriginale.Controls.Count > 0 AndAlso TypeOf TabOriginale.Controls(0) Is IPagina Then
                    Dim Pag As IPagina = TabOriginale.Controls(0)
                    If TypeOf Pag Is CVista Then
                        Dim Pag1 As CVista = Pag
                        If Pag1.ElencoTabelle.Contains(NomeTabella) Then
                            Pag1.Aggiorna(NomeTabella)
                        End If
                    End If
                    If TypeOf Pag Is CWebView Then
                        Dim Pag1 As CWebView = Pag
                        Pag1.Aggiorna(NomeTabella)
                    End If
                    ' This table comparison is case-sensitive, unlike the one in
                    ' ForzaAggiornaAnagrafica.
                    If Pag.VoceMenu.Modulo.NomeTabella = NomeTabella Then
                        If TypeOf Pag Is CAnagrafica Then
                            Dim pag1 As CAnagrafica = Pag
                            Dim nuovacolonna As GridColumn
                            If Elimina Then
                                ' The loop exits right after one removal, so enumeration never
                                ' continues over the changed Columns collection.
                                For Each col As GridColumn In pag1.Tabella.VistaGriglia.Columns
                                    ' A column is matched through its Tag, which can hold either a
                                    ' field or a control field with a NomeCampo. Columns with any
                                    ' other Tag are never touched.
                                    If TypeOf col.Tag Is CDati.CCampo Then
                                        If CType(col.Tag, CDati.CCampo).NomeCampo = NomeCampo Then
                                            pag1.Tabella.VistaGriglia.Columns.Remove(col)
                                            Exit For
                                        End If
                                    End If

                                    If TypeOf col.Tag Is CDati.CCampoControllo Then
                                        If CType(col.Tag, CDati.CCampoControllo).NomeCampo = NomeCampo Then
                                            pag1.Tabella.VistaGriglia.Columns.Remove(col)
                                            Exit For
                                        End If
                                    End If
                                Next
                            Else
                                ' Adding is idempotent: if a matching column already exists,
                                ' nothing is created, so repeated calls do not duplicate columns.
                                Dim pres As Boolean = False
                                ' An existing column sets pres and ends the search for this tab.
                                For Each col As GridColumn In pag1.Tabella.VistaGriglia.Columns
                                    If TypeOf col.Tag Is CDati.CCampo Then
                                        If CType(col.Tag, CDati.CCampo).NomeCampo = NomeCampo Then
                                            pres = True
                                            Exit For
                                        End If
                                    End If
                                    If TypeOf col.Tag Is CDati.CCampoControllo Then
                                        If CType(col.Tag, CDati.CCampoControllo).NomeCampo = NomeCampo Then
                                            pres = True
                                            Exit For
                                        End If
                                    End If
                                Next
                                If Not pres Then
                                    ' The field definition is built from the system data for this
                                    ' table and field, then turned into a grid column on the
                                    ' page's view.
                                    Dim Campo As CDati.CCampo = DB.CreaCCampo(NT.Sistema, NomeTabella, NomeCampo)
                                    nuovacolonna = DB.AggiungiColonnaGriglia(NT.Sistema, pag1.Tabella.VistaGriglia, pag1.Tabella, Campo, NT.NPER(Campo.Editabile), errore, False)
                                    ' When no column comes back, the function stops at once with
                                    ' False. Later tabs are left unprocessed, and errore holds
                                    ' whatever the column-creation call set.
                                    If IsNothing(nuovacolonna) Then
                                        Return False
                                    End If
                                    ' The width of the newly added column is fixed, so automatic
                                    ' width adjustment of the grid does not resize it.
                                    nuovacolonna.OptionsColumn.FixedWidth = True
                                End If
                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            errore.CodiceErrore = "E106"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Reloads data for every open page tied to NomeTabella, comparing names without regard to
    ''' case. An empty name reloads every registry page and every section without its own table
    ''' name.
    ''' </summary>
    Public Function ForzaAggiornaAnagrafica(NomeTabella As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dim aggiorna As Boolean
            aggiorna = False
            For Each TabOriginale As XtraTabPage In ContenitoreTAB.TabPages
                If TabOriginale.Controls.Count > 0 Then
                    If TypeOf TabOriginale.Controls(0) Is IPagina Then
                        Dim pag As IPagina = TabOriginale.Controls(0)
                        If TypeOf pag Is CWebView Then
                            Dim Pag1 As CWebView = pag
                            ' A web view is refreshed only when its own module table matches,
                            ' which is stricter than in the other two functions.
                            If LCase(Pag1.VoceMenu.Modulo.NomeTabella) = LCase(NomeTabella) Then
                                CType(pag, CWebView).Aggiorna(NomeTabella)
                            End If
                        End If
                        If TypeOf pag Is CVista Then
                            Dim pag1 As CVista = pag
                            ' The lowercased name is used for both lookup and refresh, so a view
                            ' matches only if its list holds that lowercase form.
                            If pag1.ElencoTabelle.Contains(LCase(NomeTabella)) Then
                                pag1.Aggiorna(LCase(NomeTabella))
                            End If
                        End If
                        If TypeOf pag Is CAnagrafica Then
                            ' The flag is cleared for each registry page, so a match on one tab
                            ' does not carry over to the next.
                            aggiorna = False
                            If LCase(pag.VoceMenu.Modulo.NomeTabella) = LCase(NomeTabella) Then aggiorna = True
                            If NomeTabella = "" Then aggiorna = True
                            If aggiorna Then
                                CType(pag, CAnagrafica).CTabella1.TabellaDB = CType(pag, CAnagrafica).CTabella1.TabellaDB
                                ' The page reloads through its menu item's SQL. The first failed
                                ' load ends the walk with the error that CaricaDati reported, not
                                ' E265.
                                If Not pag.CaricaDati(pag.VoceMenu.StringaSQL, errore) Then
                                    Return False
                                End If
                            End If
                        End If
                        If TypeOf pag Is CDashBoard Then
                            CType(pag, CDashBoard).AggiornaDati(LCase(NomeTabella))
                        End If
                    Else
                        ' Tabs whose first control is not a page can still be refreshed when that
                        ' control's Tag is a section object.
                        If Not IsNothing(TabOriginale.Controls(0).Tag) Then
                            If TypeOf TabOriginale.Controls(0).Tag Is Zenrerex.ISectionE Then
                                Dim sez As Zenrerex.ISectionE = TabOriginale.Controls(0).Tag
                                ' A section refreshes when it has no table name, when its table
                                ' name matches exactly, or when its GGUID equals NomeTabella.
                                ' NomeTabella can therefore also identify a single section.
                                If sez.TableName = "" Or sez.TableName = NomeTabella Or sez.GGUID = NomeTabella Then
                                    sez.Refresh(New CZenrerex.CError)
                                End If
                            End If
                        End If
                    End If
                End If

            Next

        Catch ex As Exception
            ' Any exception during the walk is reported as E265 with the exception message.
            errore.CodiceErrore = "E265"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

End Class
