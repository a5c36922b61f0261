' Editing and utility routines for CPocketSell. Copy, cut, paste and row insertion keep the grid's
' row order and the "ind" column in step. Reminder times are worked out from a start date, and
' update packages are checked against a seed value. The file also builds HTTP requests with an
' optional proxy, turns version strings into comparable numbers and finds a downloaded updater. It
' also lets the user choose a stored archive for a table. CopiaRigheTabella fills
' RigheTabelleCopiate and TabellaCopiata. IncollaRigheTabella later reads both, so a copy must run
' before a paste to have anything to insert.
Imports System.IO
Imports System.Net
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Collections.Generic
Imports MoonSharp.Interpreter
Imports DevExpress.XtraReports.UI
Imports MoonSharp.Interpreter.Serialization.Json
Imports Newtonsoft.Json.Linq
Imports DevExpress.Printing.Core
Imports System.Data.SqlClient
Imports FastColoredTextBoxNS
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraPrinting
Imports System.Drawing.Printing
Imports DevExpress.XtraRichEdit.API.Native
Imports DevExpress.XtraCharts
Imports DevExpress.XtraBars
Imports DevExpress.XtraGauges.Core.Model
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraGauges.Core.Drawing
Imports DevExpress.XtraGauges.Win.Gauges.Linear
Imports DevExpress.XtraGauges.Win
Imports DevExpress.XtraGauges.Base
Imports DevExpress.XtraGauges.Core.Styles
Imports TXTextControl
Imports DevExpress.XtraBars.Docking2010.Customization
Imports DevExpress.Office.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraGauges.Win.Gauges.Circular
Imports DevExpress.Data.Utils
Imports DevExpress.XtraSpreadsheet.Model
Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.Data.Filtering
Imports DevExpress.Utils
Imports DevExpress.Diagram.Core
Imports DevExpress.XtraDiagram
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraRichEdit.Export
Imports DevExpress.XtraScheduler.Reporting
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraDiagram.Layout
Imports DevExpress.XtraReportsExportUI
Imports Microsoft.Web.WebView2.WinForms
Imports Microsoft.Web.WebView2.Core
Imports System.Drawing.Drawing2D

Partial Class CPocketSell

    ''' <summary>
    ''' Inserts the rows held in RigheTabelleCopiate just after the focused row. Every row after the
    ''' focused one is buffered and removed, the pasted rows are appended, then the buffered tail is
    ''' added back. Example: with four rows, the focus on the second and one copied row, old rows 3
    ''' and 4 are buffered, the pasted row becomes third, and the old rows follow and are renumbered
    ''' 4 and 5. With no focused row, the pasted rows simply go at the end.
    ''' </summary>
    Function IncollaRigheTabella(Tabella As Zenrerex.CTabella, ByRef errore As Zenrerex.CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try
            ' The matching EndDataUpdate is in Finally, so the grid is unlocked on success, on an
            ' early Return and on an exception.
            Tabella.VistaGriglia.BeginDataUpdate()

            Dim righe As List(Of DataRow)
            righe = New List(Of DataRow)

            Dim NRiga As DataRow
            NRiga = Tabella.VistaGriglia.GetDataRow(Tabella.VistaGriglia.FocusedRowHandle)
            If IsNothing(NRiga) = False Then

                Dim tagliafine As Boolean
                tagliafine = False
                Dim RigheTagliate As List(Of DataRow)
                RigheTagliate = New List(Of DataRow)
                ' tagliafine turns on only after the focused row has been passed, so that row and
                ' every row before it stay in place. Deleted rows after the focus are neither
                ' buffered nor removed.
                For Each riga As DataRow In Tabella.TabellaDati.Rows
                    If tagliafine = True AndAlso riga.RowState <> DataRowState.Deleted Then
                        Dim n As DataRow
                        n = Tabella.TabellaDati.NewRow

                        ' The values are copied into a detached row because the original is
                        ' removed from the table just below.
                        n.ItemArray = riga.ItemArray
                        righe.Add(n)
                        RigheTagliate.Add(riga)
                    End If
                    If riga.Equals(NRiga) = True Then
                        tagliafine = True
                    End If
                Next

                ' Removal happens after the loop, because changing Rows while enumerating it would
                ' throw.
                For Each riga As DataRow In RigheTagliate
                    Tabella.TabellaDati.Rows.Remove(riga)
                Next
            End If


            Dim rigatabellacopiata As List(Of Dictionary(Of String, Object))
            ' Each copied row is a list of dictionaries, one per field, built by
            ' CopiaRigheTabella. The list holds the name (NC), value (VA), field type (TC),
            ' companion values (SO) and the source row's gguid (GGUID).
            For Each rigatabellacopiata In Me.RigheTabelleCopiate
                Dim NR As DataRow
                NR = Tabella.AggiungiRiga(True)

                Dim elem As Dictionary(Of String, Object)

                For Each elem In rigatabellacopiata
                    ' Fields that the target table lacks are skipped, so rows can be pasted
                    ' between tables with different fields.
                    If Tabella.ElencoCampi.ContainsKey(elem("NC")) = True Then
                        NR(elem("NC")) = elem("VA")

                        ' Companion values are restored only when the target has the matching
                        ' prefixed column. For a position field, SO holds the data, latitude and
                        ' longitude in that order.
                        If elem("TC") = Zenrerex.CDati.TipoCampo.SottoTabella And NR.Table.Columns.Contains("gguid_" & elem("NC")) = True Then
                            NR("gguid_" & elem("NC")) = elem("SO")(0)
                        End If

                        If elem("TC") = Zenrerex.CDati.TipoCampo.StatoDocumento And NR.Table.Columns.Contains("dat_" & elem("NC")) = True Then
                            NR("dat_" & elem("NC")) = elem("SO")(0)
                        End If

                        If elem("TC") = Zenrerex.CDati.TipoCampo.PosizioneGeografica And NR.Table.Columns.Contains("dat_" & elem("NC")) = True Then
                            NR("dat_" & elem("NC")) = elem("SO")(0)
                            NR("lat_" & elem("NC")) = elem("SO")(1)
                            NR("lng_" & elem("NC")) = elem("SO")(2)
                        End If

                        If elem("TC") = Zenrerex.CDati.TipoCampo.File And NR.Table.Columns.Contains("file_" & elem("NC")) = True Then
                            NR("file_" & elem("NC")) = elem("SO")(0)
                        End If

                        ' When a sub-table field points at the table that was copied from, its
                        ' link is set to the source row's gguid. Because this runs after the SO
                        ' assignment above, it overrides that value.
                        If Tabella.ElencoCampi(elem("NC")).TipoCampo = Zenrerex.CDati.TipoCampo.SottoTabella Then
                            If Tabella.ElencoCampi(elem("NC")).Parametri("ntab").ToString = Me.TabellaCopiata Then
                                NR("gguid_" & elem("NC")) = elem("GGUID").ToString
                            End If
                        End If

                    End If
                Next
                NR("NN") = True
            Next

            ' The buffered tail goes back in after the pasted rows. Fresh rows are made here
            ' because the buffered ones came from NewRow and were never attached.
            If righe.Count > 0 Then
                For Each NR As DataRow In righe
                    Dim nuovariga1 As DataRow = Tabella.TabellaDati.NewRow
                    nuovariga1.ItemArray = NR.ItemArray
                    Tabella.TabellaDati.Rows.Add(nuovariga1)
                Next
            End If

            Dim index As Integer
            index = 1

            ' Renumbers "ind" from 1 over the rows that are not deleted, in table order. Only rows
            ' whose number changes have NN set to True.
            For Each r As DataRow In Tabella.TabellaDati.Rows
                If r.RowState = DataRowState.Deleted Then Continue For
                If r("ind") <> index Then
                    r("ind") = index
                    r("NN") = True
                End If
                index = index + 1
            Next

            ' Recalculation runs after renumbering, so expressions see the final order. On failure
            ' errore already holds the callee's code and is passed on as it is.
            If Tabella.ForzaRicalcoloEspressioni(errore) = False Then
                Return False
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E291"
            errore.MessaggioErrore = ex.Message
            Return False
        Finally
            Tabella.VistaGriglia.EndDataUpdate()
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Uses the same split, append and restore steps as IncollaRigheTabella, but adds a single row
    ''' from AggiungiRiga(True) after the focused row instead of the copied rows. It reports E366 on
    ''' an exception.
    ''' </summary>
    Function InserisciRiga(Tabella As Zenrerex.CTabella, ByRef errore As Zenrerex.CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try
            Tabella.VistaGriglia.BeginDataUpdate()

            Dim righe As List(Of DataRow)
            righe = New List(Of DataRow)

            Dim NRiga As DataRow
            NRiga = Tabella.VistaGriglia.GetDataRow(Tabella.VistaGriglia.FocusedRowHandle)
            If IsNothing(NRiga) = False Then

                Dim tagliafine As Boolean
                tagliafine = False
                Dim RigheTagliate As List(Of DataRow)
                RigheTagliate = New List(Of DataRow)
                For Each riga As DataRow In Tabella.TabellaDati.Rows
                    If tagliafine = True AndAlso riga.RowState <> DataRowState.Deleted Then
                        Dim n As DataRow
                        n = Tabella.TabellaDati.NewRow

                        n.ItemArray = riga.ItemArray
                        righe.Add(n)
                        RigheTagliate.Add(riga)
                    End If
                    If riga.Equals(NRiga) = True Then
                        tagliafine = True
                    End If
                Next

                For Each riga As DataRow In RigheTagliate
                    Tabella.TabellaDati.Rows.Remove(riga)
                Next
            End If


            Tabella.AggiungiRiga(True)

            If righe.Count > 0 Then
                For Each NR As DataRow In righe
                    Dim nuovariga1 As DataRow = Tabella.TabellaDati.NewRow
                    nuovariga1.ItemArray = NR.ItemArray
                    Tabella.TabellaDati.Rows.Add(nuovariga1)
                Next
            End If

            Dim index As Integer
            index = 1

            For Each r As DataRow In Tabella.TabellaDati.Rows
                If r.RowState = DataRowState.Deleted Then Continue For
                If r("ind") <> index Then
                    r("ind") = index
                    r("NN") = True
                End If
                index = index + 1
            Next

            If Tabella.ForzaRicalcoloEspressioni(errore) = False Then
                Return False
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E366"
            errore.MessaggioErrore = ex.Message
            Return False
        Finally
            Tabella.VistaGriglia.EndDataUpdate()
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Keeps references to the selected DataRow objects in RigheCopiate, not snapshots, so later
    ''' edits to those rows show through the list. When cutting, EliminaRighe runs only after the
    ''' list is filled.
    ''' </summary>
    Function CopiaRigheTabellaGenerica(Tabella As Zenrerex.CTabella, TagliaRighe As Boolean, ByRef errore As Zenrerex.CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try
            Me.RigheCopiate.Clear()                     'svuoto la lista di copia

            Dim righe() As Integer
            righe = Tabella.VistaGriglia.GetSelectedRows
            ' With no selection GetSelectedRows returns an empty array, UBound is -1 and the loop
            ' does not run. Handles with no data row give Nothing and are skipped.
            For i As Integer = 0 To UBound(righe)
                Dim riga As DataRow
                riga = Tabella.VistaGriglia.GetDataRow(righe(i))
                If IsNothing(riga) = False Then
                    If riga.RowState <> DataRowState.Deleted Then
                        Me.RigheCopiate.Add(riga)
                    End If
                End If
            Next

            If TagliaRighe = True Then
                Tabella.EliminaRighe()
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E292"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Takes a value snapshot of each selected row that is not deleted, one dictionary per field,
    ''' in the format IncollaRigheTabella reads. Later edits or a cut do not change the copied data.
    ''' TabellaCopiata is recorded only when the whole copy succeeds.
    ''' </summary>
    Function CopiaRigheTabella(Tabella As Zenrerex.CTabella, TagliaRighe As Boolean, ByRef errore As Zenrerex.CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try

            ' Ends any cell edit in progress, so the value being typed is part of what gets
            ' copied.
            Tabella.VistaGriglia.CloseEditor()
            Tabella.VistaGriglia.PostEditor()

            ' A new copy always replaces the previous one. If an exception happens partway, the
            ' list may hold only some of the selected rows.
            Me.RigheTabelleCopiate.Clear()          'svuoto la lista di copia

            Dim dtorig As DataTable
            dtorig = Tabella.TabellaDati

            Dim righe() As Integer
            righe = Tabella.VistaGriglia.GetSelectedRows

            For i As Integer = 0 To UBound(righe)
                Dim riga As DataRow
                riga = Tabella.VistaGriglia.GetDataRow(righe(i))
                If IsNothing(riga) = False Then
                    If riga.RowState <> DataRowState.Deleted Then
                        Dim nuovarigatabella As New List(Of Dictionary(Of String, Object))

                        Dim elenco_campi As List(Of String)
                        elenco_campi = New List(Of String)(Tabella.ElencoCampi.Keys)

                        For Each campo As System.String In elenco_campi
                            Dim subobjects As New List(Of String)

                            Dim dict As New Dictionary(Of String, Object)
                            dict.Add("NC", Tabella.ElencoCampi(campo).NomeCampo)
                            dict.Add("VA", riga(Tabella.ElencoCampi(campo).NomeCampo))
                            dict.Add("TC", Tabella.ElencoCampi(campo).TipoCampo)
                            dict.Add("GGUID", riga("gguid"))


                            ' SO collects the extra columns each field type keeps beside its main
                            ' value, in a fixed order that the paste reads by position. Tree
                            ' fields store their gguid_ value here too, although the paste code
                            ' restores companions only for sub-table, document-state, position and
                            ' file fields.
                            If Tabella.ElencoCampi(campo).TipoCampo = CDati.TipoCampo.SottoTabella Or Tabella.ElencoCampi(campo).TipoCampo = CDati.TipoCampo.Albero Then
                                subobjects.Add(riga("gguid_" & Tabella.ElencoCampi(campo).NomeCampo))
                            End If

                            If Tabella.ElencoCampi(campo).TipoCampo = CDati.TipoCampo.StatoDocumento Or Tabella.ElencoCampi(campo).TipoCampo = CDati.TipoCampo.PosizioneGeografica Then
                                subobjects.Add(riga("dat_" & Tabella.ElencoCampi(campo).NomeCampo))
                            End If

                            If Tabella.ElencoCampi(campo).TipoCampo = CDati.TipoCampo.PosizioneGeografica Then
                                subobjects.Add(riga("lat_" & Tabella.ElencoCampi(campo).NomeCampo))
                                subobjects.Add(riga("lng_" & Tabella.ElencoCampi(campo).NomeCampo))
                            End If

                            If Tabella.ElencoCampi(campo).TipoCampo = CDati.TipoCampo.File Then
                                subobjects.Add(riga("file_" & Tabella.ElencoCampi(campo).NomeCampo))
                            End If

                            dict.Add("SO", subobjects)

                            nuovarigatabella.Add(dict)
                        Next

                        Me.RigheTabelleCopiate.Add(nuovarigatabella)             'aggiungo la lista corrente ai dati clonati da copiare
                    End If
                End If
            Next

            If TagliaRighe = True Then
                Tabella.EliminaRighe()
            End If

            Me.TabellaCopiata = Tabella.NomeTabella
        Catch ex As Exception
            errore.CodiceErrore = "E293"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Returns the moment a reminder should fire by subtracting the chosen lead time from
    ''' DataInizio. Example: a start of 10:00 with Ora1 gives 09:00, and Settimana1 moves the date
    ''' back seven days. Any value not listed leaves DataInizio unchanged.
    ''' </summary>
    Function CalcolaTempoPromemoria(DataInizio As Date, TempoPromemoria As Zenrerex.CDati.CNotifica.TipiPromemoria) As Date
        Dim tempodapromemeoria As Date = DataInizio

        Select Case TempoPromemoria
            Case CDati.CNotifica.TipiPromemoria.Minuti10
                tempodapromemeoria = tempodapromemeoria - New TimeSpan(0, 10, 0)

            Case CDati.CNotifica.TipiPromemoria.Minuti30
                tempodapromemeoria = tempodapromemeoria - New TimeSpan(0, 30, 0)

            Case CDati.CNotifica.TipiPromemoria.Minuti5
                tempodapromemeoria = tempodapromemeoria - New TimeSpan(0, 5, 0)

            Case CDati.CNotifica.TipiPromemoria.Ora1
                tempodapromemeoria = tempodapromemeoria - New TimeSpan(1, 0, 0)

            Case CDati.CNotifica.TipiPromemoria.Ora2
                tempodapromemeoria = tempodapromemeoria - New TimeSpan(2, 0, 0)

            Case CDati.CNotifica.TipiPromemoria.Ore12
                tempodapromemeoria = tempodapromemeoria - New TimeSpan(12, 0, 0)

            Case CDati.CNotifica.TipiPromemoria.Giorno1
                tempodapromemeoria = tempodapromemeoria.AddDays(-1)

            Case CDati.CNotifica.TipiPromemoria.Giorni2
                tempodapromemeoria = tempodapromemeoria.AddDays(-2)

            Case CDati.CNotifica.TipiPromemoria.Settimana1
                tempodapromemeoria = tempodapromemeoria.AddDays(-7)
        End Select

        Return tempodapromemeoria
    End Function

#Region "Funzioni specializzate per la gestione dell'aggiornamento con super seme"
    ''' <summary>
    ''' A mismatch counts only when the system has a non-empty seed that differs from the given one,
    ''' so a system with an empty seed accepts any package. Administrators and super users may
    ''' confirm and go on. In that case the function returns True, but errore still holds E296,
    ''' because it is never reset here.
    ''' </summary>
    Function ControllaSeme(Sistema As Zenrerex.CSistema, Seme As String, ByRef errore As Zenrerex.CPocketSell.CErrore) As Boolean
        If Sistema.Seme <> Seme And Sistema.Seme <> "" Then
            errore.CodiceErrore = "E296"
            errore.MessaggioErrore = TR("PACKNOCOMPATIBLE")
            If Sistema.Amministratore = True Or MMain.NT.SuperU = True Then
                Dim rispostummy As Zenrerex.FMessaggio.TipoMessaggio
                rispostummy = CBOX(TR("QUESTSEEDNOTCOMP"), Zenrerex.FMessaggio.TipoPulsanti.SINO, Zenrerex.FMessaggio.TipoIcona.Critico, "OK")
                If rispostummy = Zenrerex.FMessaggio.TipoMessaggio.No Then Return False
            Else
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Reads the SEED entry of the JObject stored under "data". An empty SEED passes without a
    ''' check. A missing SEED gives E297 and a missing "data" gives E298. Here only Me.SuperU can
    ''' override; unlike ControllaSeme, administrator status does not count.
    ''' </summary>
    Function ControllaSuperSeme(Corpo As Dictionary(Of String, Object), ByRef errore As Zenrerex.CPocketSell.CErrore) As Boolean
        If Corpo.ContainsKey("data") = True Then
            Dim dati As JObject
            ' Assumes the "data" value is a JObject. Any other type makes this assignment throw,
            ' and the function has no handler for that.
            dati = Corpo("data")

            If dati.ContainsKey("SEED") = True Then
                If dati("SEED").ToString() <> "" Then
                    If Me.ControllaSeme(Me.Sistema, dati("SEED").ToString(), errore) = False Then
                        Return False
                    End If
                End If
            Else
                errore.CodiceErrore = "E297"
                errore.MessaggioErrore = TR("PACKNOCOMPATIBLE")

                If Me.SuperU = True Then
                    Dim rispostummy As Zenrerex.FMessaggio.TipoMessaggio
                    rispostummy = CBOX(TR("QUESTSEEDNOTCOMP"), Zenrerex.FMessaggio.TipoPulsanti.SINO, Zenrerex.FMessaggio.TipoIcona.Critico, "OK")
                    If rispostummy = Zenrerex.FMessaggio.TipoMessaggio.No Then Return False
                Else
                    Return False
                End If
            End If
        Else
            errore.CodiceErrore = "E298"
            errore.MessaggioErrore = TR("PACKNOCOMPATIBLE")

            If Me.SuperU = True Then
                Dim rispostummy As Zenrerex.FMessaggio.TipoMessaggio
                rispostummy = CBOX(TR("QUESTSEEDNOTCOMP"), Zenrerex.FMessaggio.TipoPulsanti.SINO, Zenrerex.FMessaggio.TipoIcona.Critico, "OK")
                If rispostummy = Zenrerex.FMessaggio.TipoMessaggio.No Then Return False
            Else
                Return False
            End If
        End If

        Return True
    End Function
#End Region

    Function CreaConnessioneHTTP(Url As String) As HttpWebRequest
        ' SecurityProtocol is a process-wide setting, so it also affects every later HTTP request
        ' in the application, not just this one.
        System.Net.ServicePointManager.SecurityProtocol = CType(3072, System.Net.SecurityProtocolType)                 ' Massimo = 3072 (TLS 1.2)

        Dim objHTTP As System.Net.HttpWebRequest
        objHTTP = HttpWebRequest.Create(Url)

        ' These limits are set on the ServicePoint that all requests to the same host share. A
        ' connection limit of 5 and an idle time of 5000 ms therefore apply to every request to
        ' that host.
        objHTTP.ServicePoint.ConnectionLimit = 5
        objHTTP.ServicePoint.MaxIdleTime = 5000

        If Me.Proxy <> "" Then
            Dim myProxy As New System.Net.WebProxy()
            myProxy.Address = New System.Uri(Me.Proxy & ":" & Me.PortaProxy)

            objHTTP.Proxy = myProxy
        End If

        Return objHTTP
    End Function


    Function SistemaNumeroVersione(versioneprogramma As String) As Double
        Dim divisioni() As String
        divisioni = Split(versioneprogramma, ".")

        Dim n As Double = Val(Format(Val(divisioni(0)), "000") & Format(Val(divisioni(1)), "000") & Format(Val(divisioni(2)), "000") & Format(Val(divisioni(3)), "000"))

        Return n
    End Function

    ''' <summary>
    ''' Returns the full path of the first updater executable found in PercorsoTempUpdate, following
    ''' the order GetFiles returns, or "" if none is found. A missing folder makes GetFiles throw
    ''' DirectoryNotFoundException.
    ''' </summary>
    Function PresenzaFileUpdate() As String
        Dim files As String()
        files = Directory.GetFiles(Me.PercorsoTempUpdate, "*.exe")

        For Each Percorso As String In files
            Dim datpercorso As DatPercorsoFile
            datpercorso = SmontaPercorso(Percorso)

            ' The name is lower-cased first, so "_update" matches whatever its case.
            If InStr(LCase(datpercorso.NomeFile), "_update") > 0 And LCase(datpercorso.EstensioneFile) = "exe" Then     'in pratica: cerco il file di instalazione di pocket sell. Il file di 
                'aggiornamente è l'unico file dove vi è la dicitura update nel nome e che termina con  l'estensione exe
                Return datpercorso.PercorsoCompleto
            End If
        Next

        Return ""
    End Function

    Public Property PercorsoDesktop As String
        Get
            Return _PercorsoDesktop
        End Get
        Set(ByVal value As String)
            _PercorsoDesktop = value
        End Set
    End Property

    Public Property PercorsoRewind As String
        Get
            Return _PercorsoRewind
        End Get
        Set(ByVal value As String)
            _PercorsoRewind = value
        End Set
    End Property

    ''' <summary>
    ''' Each assignment also recomputes SerialePC. The backing field is written first, so
    ''' LeggiSerialePC runs after the new path is stored.
    ''' </summary>
    Public Property PercorsoProgramma As String
        Get
            Return Me._PercorsoProgramma
        End Get
        Set(ByVal value As String)
            Me._PercorsoProgramma = value
            Me.SerialePC = Me.LeggiSerialePC
        End Set
    End Property

    ''' <summary>
    ''' Shows a single-selection dialog listing the archive names stored for NomeTabella that have
    ''' eli = 0, in name order. It returns the chosen name, or "" if the dialog was closed with X or
    ''' the grid column could not be added. The Using block disposes the form on every exit path,
    ''' the early Return included.
    ''' </summary>
    Function SceltaArchivio(NomeTabella As String) As String
        Using FScelta As New FSceltaSuTabella
        FScelta.Text = TR("ARCHIVETABLE") & " " & NomeTabella

        Dim dt As New DataTable
        Dim colonna As New DataColumn
        colonna.Caption = TR("ARCHIVE")
        colonna.ColumnName = "archivename"
        colonna.DataType = System.Type.GetType("System.String")
        dt.Columns.Add(colonna)

        ' The column must be added to the grid before the dialog's table is bound, or the archive
        ' names would have nowhere to show.
        If IsNothing(MMain.DB.AggiungiColonnaGriglia(Me.Sistema, FScelta.CTabella1.VistaGriglia, FScelta.CTabella1, New CDati.CCampo("archivename", TR("ARCHIVE"), CDati.TipoCampo.Testo), True, MMain.Errore, False)) = True Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Return ""
        End If

        FScelta.SelezioneSingola = True
        FScelta.CTabella1.TabellaDati = dt

        Dim archivi As DataTable
        ' Single quotes in the table name are doubled before it is placed inside the SQL string
        ' literal.
        archivi = Me.Sistema.Tabella("SELECT * From so_archives WHERE tablename='" & Replace(NomeTabella, "'", "''") & "' AND eli=0 order by archivename")
        For Each riga As DataRow In archivi.Rows
            Dim nuovariga As DataRow = FScelta.CTabella1.TabellaDati.NewRow
            ' Each listed row gets a new gguid, NN set to False and CC set to 0, along with the
            ' archive name.
            nuovariga("gguid") = System.Guid.NewGuid.ToString
            nuovariga("NN") = False
            nuovariga("CC") = 0
            nuovariga("archivename") = riga("archivename")
            FScelta.CTabella1.TabellaDati.Rows.Add(nuovariga)
        Next

        FScelta.ShowDialog()

        If FScelta.ChiusoConX = True Then
            Return ""
        Else
            Return FScelta.RigaSelezionata("archivename")
        End If
        End Using
    End Function
End Class
