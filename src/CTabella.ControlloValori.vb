' Validates the rows of the grid's data table and records the user's column layout. Each of the
' three checks first ends the active cell edit so a pending value is in the table, stops at the
' first failure, marks the offending row or rows by setting CC to 1, fills the error passed by
' reference and returns False. An exception is also reported as False with its message. The
' counter check compares values inside the table and then row by row through
' DB.ControlloSingolaRigaDoppiContatori, and the non-duplicable check also runs a SELECT on
' _NomeTabella when Dettaglio is set. Resizing a column copies widths and sort orders into the
' columns' descriptors, then SalvaFormaGrigliaUtente rebuilds the layout array, stores it in
' NT.Sistema.FormeGriglie and queues its key in FormeGriglieDaSalvare.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraLayout.Utils
Imports System.Drawing.Drawing2D
Imports DevExpress.XtraBars
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils.Drawing
Imports Ionic.Zip
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraBars.Docking2010
Imports NCalc
Imports zenrora
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports TXTextControl
Imports System.IO.Compression
Imports DevExpress.XtraDiagram
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Newtonsoft.Json
Imports DevExpress.XtraEditors.Mask
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraPrinting.Crypt
Imports DevExpress.XtraRichEdit.Forms
Imports DevExpress.XtraReports
Imports System.Linq
Imports Zenrerex.Calendario
Imports DevExpress.XtraEditors.Drawing
Imports DevExpress.Data
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraBars.Docking2010.Views

Partial Friend Class CTabella
    Inherits UserControl
    Implements IControlloCampo

    ''' <summary>
    ''' Margins taken from MargineControlloW and MargineControlloH; the constructor applies the
    ''' width to layout columns 0 and 2 and the height to rows 0 and 4, which frame the grid.
    ''' </summary>
    Private MargineW As Integer = MargineControlloW
    Private MargineH As Integer = MargineControlloH

    ''' <summary>
    ''' When True, the saved layout key gets a "*" prefix, so a section table keeps a layout apart
    ''' from the plain table of the same name.
    ''' </summary>
    Public TabellaSezione As Boolean = False
    Dim _MODATT As Boolean = False

    Friend TemplatePromemoria As JArray = New JArray

#Region "Costruttore"
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' The view's Tag holds this control, so code that is given only the view can reach the
        ' owning CTabella.
        VistaGriglia.Tag = Me
        Griglia.LookAndFeel.SkinName() = SkinTabella
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        VistaGriglia.Appearance.FocusedRow.BackColor = NT.ColoreFocusSfondoRiga
        VistaGriglia.Appearance.FocusedRow.ForeColor = NT.ColoreFocusTestoRiga
        ' Layout row 3 is collapsed to zero height and TextEdit1 is hidden at start.
        TableLayoutPanel1.RowStyles(3).Height = 0
        TextEdit1.Visible = False
        VistaGriglia.Appearance.SelectedRow.BackColor() = NT.ColoreSelezioneSfondoRiga
        VistaGriglia.Appearance.SelectedRow.ForeColor() = NT.ColoreSelezioneTestoRiga
        VistaGriglia.Appearance.SelectedRow.Options.UseBackColor = True
        TableLayoutPanel1.ColumnStyles(0).Width = MargineW
        TableLayoutPanel1.ColumnStyles(2).Width = MargineW
        TableLayoutPanel1.RowStyles(0).Height = MargineH
        TableLayoutPanel1.RowStyles(4).Height = MargineH
        ' Buttons not hidden here keep their designer visibility; tooltips below are set on all of
        ' them, hidden ones included.
        VisualizzaBottone(TipoBottone.SelezionaTutto) = False
        VisualizzaBottone(TipoBottone.Modificatori) = False
        VisualizzaBottone(TipoBottone.Commenti) = False
        VisualizzaBottone(TipoBottone.Script) = False
        VisualizzaBottone(TipoBottone.Tools) = False
        VisualizzaBottone(TipoBottone.DettaglioRecord) = False

        ToolTipBottone(TipoBottone.Aggiungi) = NT.TR("ADD")
        ToolTipBottone(TipoBottone.Elimina) = NT.TR("DELETE")
        ToolTipBottone(TipoBottone.Su) = NT.TR("UP")
        ToolTipBottone(TipoBottone.Giu) = NT.TR("DOWN")
        ToolTipBottone(TipoBottone.SelezionaTutto) = NT.TR("SELECTALL")
        ToolTipBottone(TipoBottone.Commenti) = NT.TR("COMMENTS")
        ToolTipBottone(TipoBottone.Script) = NT.TR("FUNCTIONS")
        ToolTipBottone(TipoBottone.Modificatori) = NT.TR("MODIFIERS")
        ToolTipBottone(TipoBottone.Tools) = NT.TR("TOOLS")
        ToolTipBottone(TipoBottone.Promemoria) = NT.TR("REMINDER")
        ToolTipBottone(TipoBottone.DettaglioRecord) = NT.TR("DETAILROW")

        ' Secondary buttons are sorted by Tag: 0 is the settings button and stays visible, and
        ' every other value is hidden, with 1 and 2 also getting their own tooltips. Tag is
        ' compared as Object, so a button with no Tag counts as 0.
        For Each ib As Object In BottoniSecondari.Buttons

            If TypeOf ib Is WindowsUIButton Then
                Dim b As WindowsUIButton = ib
                If b.Tag <> 0 Then
                    CType(ib, WindowsUIButton).Visible = False
                    If b.Tag = 1 Then
                        b.ToolTip = NT.TR("GUIDE")
                    End If
                    If b.Tag = 2 Then
                        b.ToolTip = NT.TR("VIDEOTUTORIALN4")

                    End If
                Else
                    b.ToolTip = NT.TR("SETTINGS")
                End If

            End If
        Next
        Griglia.Dock = DockStyle.Fill

        If Not IsNothing(NT.Sistema) Then

            Dim OpzioniAdmin As String = NT.Sistema.OpzioniAdmin

        End If

    End Sub
#End Region

#Region "Controllo Valori"
    ''' <summary>
    ''' Checks each counter named in Contatori that is in ElencoCampi, has parameter man = 1 and
    ''' passes NT.NPER on its Editabile value. For each non-deleted row with a non-empty value, it
    ''' first looks for the same value in another row of the table. It then calls
    ''' DB.ControlloSingolaRigaDoppiContatori with the row's gguid and, when one is configured, the
    ''' date field named by cmpdata. Returns True only when no check failed.
    ''' </summary>
    Function ControllaCampiContatori(ByRef errore As CPocketSell.CErrore) As Boolean

        errore.Reset()
        Try

            ' Closing and posting the editor puts a value still being typed into the DataTable, so
            ' that value is checked too; the other two checks do the same.
            Me.VistaGriglia.CloseEditor()
            Me.VistaGriglia.PostEditor()

            Dim campodata As CDati.CCampoControllo = Nothing

            For Each c As String In Contatori

                If ElencoCampi.ContainsKey(c) Then

                    ' Cleared for each counter so a date field found for an earlier counter is not
                    ' reused.
                    campodata = Nothing

                    ' The cmpdata parameter names the date field tied to this counter; it is used
                    ' only when non-empty and itself a key of ElencoCampi.
                    If ElencoCampi(c).Parametri.ContainsKey("cmpdata") Then
                        If ElencoCampi(c).Parametri("cmpdata").ToString <> "" Then
                            If ElencoCampi.ContainsKey(ElencoCampi(c).Parametri("cmpdata").ToString) Then
                                campodata = ElencoCampi(ElencoCampi(c).Parametri("cmpdata").ToString)
                            End If
                        End If
                    End If

                    If ElencoCampi.ContainsKey(c) Then
                        If ElencoCampi(c).Parametri.ContainsKey("man") Then
                            If ElencoCampi(c).Parametri("man") = 1 And NT.NPER(ElencoCampi(c).Editabile) Then

                                For Each riga As DataRow In Me._TabellaDati.Rows
                                    If riga.RowState <> DataRowState.Deleted Then
                                        'controllo doppio contatore nella tabella
                                        If riga(ElencoCampi(c).NomeCampo) <> "" Then
                                            ' This pairwise scan stops the method at the first
                                            ' duplicate. Example: rows A and B both hold "12";
                                            ' checking A finds B, both get CC = 1, and code EDOP
                                            ' is set with no message. The cost grows with the
                                            ' square of the row count.
                                            For Each sr As DataRow In Me._TabellaDati.Rows
                                                If sr.RowState <> DataRowState.Deleted Then
                                                    If Not riga.Equals(sr) And sr(ElencoCampi(c).NomeCampo) <> "" Then
                                                        If riga(ElencoCampi(c).NomeCampo) = sr(ElencoCampi(c).NomeCampo) Then
                                                            riga.Item("CC") = 1
                                                            sr.Item("CC") = 1
                                                            errore.CodiceErrore = "EDOP"

                                                            Return False
                                                        End If
                                                    End If
                                                End If

                                            Next
                                        End If

                                        'controllo contatore esistente
                                        If riga(ElencoCampi(c).NomeCampo) <> "" Then
                                            Dim datadoc As Object = Nothing
                                            If Not IsNothing(campodata) Then
                                                If riga.Table.Columns.Contains(campodata.NomeCampo) Then
                                                    datadoc = riga(campodata.NomeCampo)
                                                End If
                                            End If
                                            ' CDate(Nothing) yields the default Date when no date
                                            ' field is configured or the column is absent. An
                                            ' empty date is checked without the date field, as
                                            ' the record's own counters are.
                                            If DB.ControlloSingolaRigaDoppiContatori(NT.Sistema, riga("gguid"), riga(ElencoCampi(c).NomeCampo), ElencoCampi(c), If(IsDBNull(datadoc), Nothing, CDate(datadoc)), If(IsDBNull(datadoc), Nothing, campodata), MMain.Errore) = False Then
                                                ' Only this row is marked, and the message carries
                                                ' the table name from _NomeTabella.
                                                riga.Item("CC") = 1
                                                errore.MessaggioErrore = NT.TR("COUNTVALUEPRESENT") & " (" & _NomeTabella & ")"

                                                Return False
                                            End If
                                        End If
                                    End If
                                Next

                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            ' Any exception, whether from the grid or from the checks, yields code E173 with the
            ' exception text.
            errore.CodiceErrore = "E173"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try


        Return True
    End Function

    ''' <summary>
    ''' Looks for repeated values in each column listed in CampiNONDuplicabili, skipping deleted
    ''' rows and empty values. A repeat inside the table marks the other row, sr, rather than the
    ''' row being scanned, while a repeat found by the query marks the scanned row. Both fill
    ''' FINDDOUBLEVALUET2, with the value replacing *v* and the column name replacing *c*.
    ''' </summary>
    Function ControllaCampiNONDuplicabili(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try

            Me.VistaGriglia.CloseEditor()
            Me.VistaGriglia.PostEditor()
            ' BeginDataUpdate holds back grid refreshes while CC values change. Every exit, the
            ' Catch included, calls EndDataUpdate so the view is not left suspended, and any new
            ' return must do the same.
            Me.VistaGriglia.BeginDataUpdate()

            ' Reads the grid's DataSource as a DataTable, while the counter check walks
            ' _TabellaDati.
            Dim dttb As DataTable = Me.Griglia.DataSource
            For Each c As String In CampiNONDuplicabili
                For Each riga As DataRow In dttb.Rows
                    If riga.RowState <> DataRowState.Deleted Then
                        If riga(c) <> "" Then
                            For Each sr As DataRow In dttb.Rows
                                If Not riga.Equals(sr) AndAlso sr.RowState <> DataRowState.Deleted Then
                                    If sr(c) = riga(c) Then
                                        sr.Item("CC") = 1
                                        errore.MessaggioErrore = Replace(Replace(NT.TR("FINDDOUBLEVALUET2"), "*v*", riga(c)), "*c*", c)
                                        VistaGriglia.EndDataUpdate()
                                        Return False
                                    End If
                                End If
                            Next
                            ' For a detail table the database is also searched for non-deleted
                            ' rows with the same value. Every returned row is compared: if any
                            ' gguidp is not the current master's gguid, the value already
                            ' belongs to another master.
                            If Not IsNothing(Dettaglio) Then
                                'se la tabella è un dettaglio verifico se il valore è già stato usato in un'altra riga
                                Dim dtts As DataTable = NT.Sistema.Tabella("SELECT gguid,gguidp,[" & c & "] FROM " & _NomeTabella & " WHERE eli=0 AND [" & c & "]='" & NT.CONVAP(riga(c)) & "'")
                                If dtts.Rows.Count > 0 Then
                                    For Each dr As DataRow In dtts.Rows
                                        If dr.Item("gguidp") <> Dettaglio.ElencoCampi("gguid")(False) Then
                                            riga.Item("CC") = 1
                                            errore.MessaggioErrore = Replace(Replace(NT.TR("FINDDOUBLEVALUET2"), "*v*", riga(c)), "*c*", c)
                                            VistaGriglia.EndDataUpdate()
                                            Return False
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next
            Next
            VistaGriglia.EndDataUpdate()

        Catch ex As Exception
            errore.CodiceErrore = "E393"
            errore.MessaggioErrore = ex.Message
            VistaGriglia.EndDataUpdate()
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Checks only rows whose NN column is True and only columns named in Obbligatori. Columns are
    ''' walked in DataTable order, so the first empty required column in that order is reported, by
    ''' its grid caption. Each field that passes sets the row's CC back to 0, clearing an earlier
    ''' mark.
    ''' </summary>
    Function ControllaCampiObbligatori(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try

            Me.VistaGriglia.CloseEditor()
            Me.VistaGriglia.PostEditor()
            VistaGriglia.BeginDataUpdate()
            Dim dttb As DataTable = Me.Griglia.DataSource
            For Each riga As DataRow In dttb.Rows
                If riga.RowState <> DataRowState.Deleted Then
                    If riga("NN") = True Then
                        If Me.Obbligatori.Count > 0 Then
                            For Each col As DataColumn In dttb.Columns
                                If Me.Obbligatori.Contains(col.ColumnName) Then
                                    If Not DB.ObbligatorioCompilatoRiga(col, riga(col.ColumnName)) Then
                                        errore.MessaggioErrore = NT.TR("FIELDOBBLIGATORYNO") & "(" & Me.VistaGriglia.Columns(col.ColumnName).Caption & ")"
                                        riga.Item("CC") = 1
                                        VistaGriglia.EndDataUpdate()
                                        Return False
                                    Else
                                        riga.Item("CC") = 0
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            Next
            VistaGriglia.EndDataUpdate()
        Catch ex As Exception
            errore.MessaggioErrore = ex.Message
            VistaGriglia.EndDataUpdate()
            Return False
        End Try

        Return True
    End Function
#End Region

#Region "Formato Griglia"
    ''' <summary>
    ''' Serialises each grid column whose Tag holds a CDati.CCampoControllo as an object: field name
    ''' NC, index IN, visibility VS through NT.CONVBO, width WD and sort order SO as an integer.
    ''' Values are read from the descriptor, not from the grid column, so they must be updated
    ''' first, as the width handler does. The array replaces or creates the table's entry in
    ''' NT.Sistema.FormeGriglie.
    ''' </summary>
    Public Function SalvaFormaGrigliaUtente(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try
            Dim arr As New JArray
            For Each c As DevExpress.XtraGrid.Columns.GridColumn In VistaGriglia.Columns
                If Not IsNothing(c.Tag) Then
                    Dim obj As New JObject()
                    Dim col As CDati.CCampoControllo = CType(c.Tag, CDati.CCampoControllo)
                    obj.Add("NC", col.NomeCampo)
                    obj.Add("IN", col.IndiceColonna)
                    obj.Add("VS", NT.CONVBO(col.VisualizzaColonna))
                    obj.Add("WD", col.LarghezzaColonna)
                    obj.Add("SO", CInt(col.Ordinamento))
                    arr.Add(obj)
                End If
            Next
            Dim nome As String = LCase(_NomeTabella)
            If TabellaSezione Then nome = "*" & nome

            Dim trovato As Boolean = False
            ' The keys are copied into a list because the loop assigns to the dictionary, and
            ' changing it while enumerating its own Keys would make the enumeration throw.
            Dim elenco As New List(Of String)(NT.Sistema.FormeGriglie.Keys)

            For Each k As String In elenco

                ' A key is the lowercase table name, with "*" for a section table, then "|" and an
                ' optional suffix; only the part before the first "|" is compared, ignoring case.
                ' Example: with _NomeTabella "Righe" and TabellaSezione True, the name "*righe"
                ' matches "*righe|" or "*RIGHE|x", and the first key met is replaced.
                Dim ks() As String = Split(k, "|")

                If LCase(ks(0)) = nome Then
                    NT.Sistema.FormeGriglie.Item(k) = arr
                    trovato = True
                    ' The key is queued only once, however many times the layout changes.
                    If NT.Sistema.FormeGriglieDaSalvare.Contains(k) = False Then
                        NT.Sistema.FormeGriglieDaSalvare.Add(k)
                    End If
                    Exit For
                End If
            Next

            ' With no match, a new key, the name followed by "|", is created and queued for
            ' saving.
            If trovato = False Then
                If NT.Sistema.FormeGriglie.ContainsKey(nome & "|") = False Then
                    NT.Sistema.FormeGriglie.Add(nome & "|", arr)
                End If
                If NT.Sistema.FormeGriglieDaSalvare.Contains(nome & "|") = False Then NT.Sistema.FormeGriglieDaSalvare.Add(nome & "|")
            End If


        Catch ex As Exception
            errore.CodiceErrore = "E318"
            errore.MessaggioErrore = ex.Message

            Return False
        End Try


        Return True
    End Function

    ''' <summary>
    ''' Runs only when the resized column carries a descriptor with a non-empty NomeTabella.
    ''' Afterwards the whole layout is rebuilt and RiordinateColonne is raised; any exception is
    ''' dropped silently, and the event is then not raised.
    ''' </summary>
    Private Sub VistaGriglia_ColumnWidthChanged(sender As Object, e As ColumnEventArgs) Handles VistaGriglia.ColumnWidthChanged
        If Not IsNothing(e.Column.Tag) Then
            If CType(e.Column.Tag, CDati.CCampoControllo).NomeTabella <> "" Then
                Try
                    For Each c As DevExpress.XtraGrid.Columns.GridColumn In VistaGriglia.Columns
                        If Not IsNothing(c.Tag) Then
                            Dim col As CDati.CCampoControllo = CType(c.Tag, CDati.CCampoControllo)
                            ' A column is updated only when its VisibleWidth differs from the
                            ' stored width; the value stored is Width, together with the current
                            ' SortOrder.
                            If c.VisibleWidth <> col.LarghezzaColonna Then
                                col.LarghezzaColonna = c.Width
                                col.Ordinamento = c.SortOrder
                                ' The DB.ElencoTabelleDB entry keyed NomeSistema|NomeTabella gets
                                ' visibility, index, width and sort order for every field except
                                ' ind.
                                If DB.ElencoTabelleDB.ContainsKey(NT.Sistema.NomeSistema & "|" & col.NomeTabella) And col.NomeCampo <> "ind" Then
                                    DB.ElencoTabelleDB(NT.Sistema.NomeSistema & "|" & col.NomeTabella).Campi(col.NomeCampo).VisualizzaColonna = col.VisualizzaColonna
                                    DB.ElencoTabelleDB(NT.Sistema.NomeSistema & "|" & col.NomeTabella).Campi(col.NomeCampo).IndiceColonna = col.IndiceColonna
                                    DB.ElencoTabelleDB(NT.Sistema.NomeSistema & "|" & col.NomeTabella).Campi(col.NomeCampo).LarghezzaColonna = col.LarghezzaColonna
                                    DB.ElencoTabelleDB(NT.Sistema.NomeSistema & "|" & col.NomeTabella).Campi(col.NomeCampo).Ordinamento = col.Ordinamento


                                End If
                            End If
                        End If

                    Next
                    ' A failed save is shown through FM only when FM is set, and the event below
                    ' is raised either way.
                    If SalvaFormaGrigliaUtente(Errore) = False Then
                        If Not IsNothing(FM) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If

                    RaiseEvent RiordinateColonne(Me)
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub


#End Region
End Class
