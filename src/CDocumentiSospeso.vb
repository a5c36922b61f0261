' Lists pending source documents linked to the current detail record and copies their rows, with
' quantities, into one of the detail's added tables. Setting Dettaglio reads the "DIS"
' configuration into CSospeso entries; ValoreCambiato then queries matching documents when a link
' field gets a value, AggiornaSchermata lists them in the upper grid, and a click runs
' CaricaDocumento to show that document's rows, with used and usable quantities, in the lower
' grid. The include actions call AggiungiRigaADocumento or AggiungiUnicaVoceADocumento. These
' write target rows whose dsc column holds a JSON of source gguids and quantities, and they update
' the in-memory DatRiga counters and RigheUsate. ModificatoValoreTabella and
' ControlloRigaEliminata read that JSON back when target rows are edited or deleted, while
' SimpleButton3 and SimpleButton4 write closing quantities to the database; Dettaglio must be set
' first, because Sospesi, CampiCollegamento and CampiQTA are filled only there.
Imports DevExpress.Data
Imports DevExpress.Export
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraSplashScreen
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System

Partial Friend Class CDocumentiSospeso
    ''' <summary>
    ''' Builds the in-memory table behind the upper grid. c is the include checkbox read by
    ''' SimpleButton5, etichetta the configuration label, documento the document title, and oggetto
    ''' keeps the DatDocumento object that the click and include handlers cast back.
    ''' </summary>
    Public Sub New()
        Call InitializeComponent()

        Griglia.LookAndFeel.SkinName = SkinTabella
        Griglia2.LookAndFeel.SkinName = SkinTabella

        Dim TB As New DataTable
        Dim C As DataColumn

        C = New DataColumn
        C.ColumnName = "c"
        C.DataType = Type.GetType("System.Boolean")
        TB.Columns.Add(C)

        C = New DataColumn
        C.ColumnName = "etichetta"
        C.DataType = Type.GetType("System.String")
        TB.Columns.Add(C)

        C = New DataColumn
        C.ColumnName = "documento"
        C.DataType = Type.GetType("System.String")
        TB.Columns.Add(C)

        C = New DataColumn
        C.ColumnName = "oggetto"
        C.DataType = Type.GetType("System.Object")
        TB.Columns.Add(C)

        Griglia.DataSource = TB

        ' Widths 0/0/100 leave only the third layout column visible. AggiornaSchermata switches to
        ' 250/100/0 when documents are found and back to this layout when none are, and the
        ' DatiCaricati setter restores it when set to False.
        TableLayoutPanel1.ColumnStyles(0).Width = 0
        TableLayoutPanel1.ColumnStyles(1).Width = 0
        TableLayoutPanel1.ColumnStyles(2).Width = 100


        SimpleButton5.Text = NT.TR("INCLUDEDOCUMENTSEL") '"Includi gruppo Selezionato"
        SimpleButton3.Text = NT.TR("EXCLUDEROWS") '"Depenna Righe"
        SimpleButton2.Text = NT.TR("SELECTALL") '"Seleziona Tutto"
        SimpleButton1.Text = NT.TR("INCLUDE") '"Includi"
        GridColumn3.Caption = NT.TR("DOCUMENT") '"Documento"

        Label1.Text = NT.TR("") '"Cerco documenti in sospeso"
    End Sub
    ''' <summary>
    ''' One accepted entry of the "DIS" configuration. It holds the documents found for it (Elenco),
    ''' the fields of the TARE table named as FROM in its ABBI mapping (Campi), and the detail's
    ''' added table that receives the copied rows (Tabella).
    ''' </summary>
    Friend Class CSospeso
        Public OggettoBase As JObject
        Public CPCOL As String = ""
        Public Etichetta As String = ""
        ''' <summary>
        ''' Cleared and refilled by ValoreCambiato for each entry whose CPCOL matches the changed
        ''' field; AggiungiDocumento also looks here to avoid listing the same table and gguid
        ''' twice.
        ''' </summary>
        Public Elenco As New List(Of DatDocumento)
        ''' <summary>
        ''' Only fields that exist in the TARE table are added; AggiungiRiga copies these columns
        ''' into DatRiga.Valori, and CaricaDocumento builds one lower-grid column for each visible
        ''' one.
        ''' </summary>
        Public Campi As New List(Of CDati.CCampo)
        Public Tabella As CTabella
        Public CampoQtaTabella As String
        Public CampoQtaPartenza As String
        Public CampoDescrizione As String
        ''' <summary>
        ''' Set to 1 when TACONF and TARE differ and to 2 when they are the same table. It picks the
        ''' dsq1/dsq2 column in the queries and the Qta1/QtaUsata1 or Qta2/QtaUsata2 pair in every
        ''' quantity update.
        ''' </summary>
        Public LivelloQta As Integer = 0
        ''' <summary>
        ''' Stays -1 unless the Dettaglio setter finds a matching so_archives row; it is written
        ''' into the JSON as ARC and into DB.DocumentiInSospesoDaControllare.
        ''' </summary>
        Public IndiceArchivio As Integer = -1

        ''' <summary>
        ''' A source document header. Tabella is the table the header was read from, and NomeTabella
        ''' is the TARE table its rows come from and whose schema the lower grid uses.
        ''' </summary>
        Friend Class DatDocumento

            Public GGUID As String
            Public Tabella As String
            Public DSP As String
            Public DSC As String
            Public DSQ1 As Single
            Public DSQ2 As Single
            Public Etichetta As String = ""
            Public Righe As New List(Of DatRiga)
            ''' <summary>
            ''' Target row holding the document title; AggiungiRigaADocumento creates it once per
            ''' document, and SimpleButton5 resets it to Nothing so each bulk include starts with a
            ''' new title row.
            ''' </summary>
            Public RigaDescrittiva As DataRow = Nothing
            Public Sospeso As CSospeso
            Public NomeTabella As String
            ''' <summary>
            ''' When False, CaricaDocumento runs StringaSQL once and fills Righe; the level-2 path
            ''' sets it True up front because its rows come from the same query that found the
            ''' document.
            ''' </summary>
            Public RigheCaricate As Boolean = False
            Public StringaSQL As String = ""
        End Class
        ''' <summary>
        ''' A source row. Qta1 and Qta2 both start from the TQTRE quantity column, while QtaUsata1
        ''' and QtaUsata2 start from dsq1 and dsq2, so usable = Qta − QtaUsata; for example Qta1 10
        ''' and dsq1 4 show 6 as usable.
        ''' </summary>
        Friend Class DatRiga
            Public GGUID As String
            Public Tabella As String
            Public DSP As String
            Public DSC As String
            Public DSQ1 As Single
            Public DSQ2 As Single
            Public Tap As String
            Public Qta1 As Single
            Public QtaUsata1 As Single
            Public Qta2 As Single
            Public QtaUsata2 As Single
            ''' <summary>
            ''' When True for the active level, CaricaDocumento leaves the row out of the lower
            ''' grid.
            ''' </summary>
            Public Eliminata1 As Boolean = False
            Public Eliminata2 As Boolean = False
            ''' <summary>
            ''' Keyed by field name, plus gguid_, dat_, lat_ and lng_ companion columns for
            ''' SottoTabella, Albero and PosizioneGeografica fields; CaricaDocumento copies every
            ''' key into the grid row, so each key must be a column of NomeTabella.
            ''' </summary>
            Public Valori As New Dictionary(Of String, Object)
            Public Documento As DatDocumento
            ''' <summary>
            ''' The lower-grid row currently showing this source row. The quantity updates edit or
            ''' remove it through this link, and the MouseDown handler sets it back to Nothing
            ''' before another document is loaded.
            ''' </summary>
            Public Riga As DataRow = Nothing
        End Class
    End Class
    ''' <summary>
    ''' Links a target row (RigaArrivo) to the source document and row it was filled from;
    ''' AggiungiRigaUsata keeps at most one per document gguid and target row.
    ''' </summary>
    Friend Class CRigaUsata
        Public Documento As CSospeso.DatDocumento
        Public RigaDocumento As CSospeso.DatRiga
        Public RigaArrivo As DataRow
        Public RigaNuova As Boolean
    End Class
    Private _DatiCaricati As Boolean = False
    ''' <summary>
    ''' Setting False resets the status label and the layout to the no-documents state; setting True
    ''' only stores the flag.
    ''' </summary>
    Public Property DatiCaricati As Boolean
        Set(value As Boolean)
            _DatiCaricati = value
            If Not _DatiCaricati Then
                Label1.Text = NT.TR("") '"Cerco documenti in sospeso"

                TableLayoutPanel1.ColumnStyles(0).Width = 0
                TableLayoutPanel1.ColumnStyles(1).Width = 0
                TableLayoutPanel1.ColumnStyles(2).Width = 100
            End If
        End Set
        Get
            Return _DatiCaricati
        End Get
    End Property
    Public Attivo As Boolean = False
    ''' <summary>
    ''' Integer.MinValue means the mouse is over no data cell; VistaGriglia_RowCellStyle compares
    ''' each row handle with this value to paint the hover colour.
    ''' </summary>
    Private HotTrackRowValue As Integer = Integer.MinValue
    Private Property HotTrackRow As Integer
        Set(value As Integer)
            ' Both the old and the new row are refreshed so the highlight is removed from one and
            ' drawn on the other; the hand cursor marks that a click will load a document.
            If Not HotTrackRowValue = value Then
                Dim OldHotTrackRow As Integer = HotTrackRowValue
                HotTrackRowValue = value
                VistaGriglia.RefreshRow(OldHotTrackRow)
                VistaGriglia.RefreshRow(HotTrackRowValue)
                Try
                    If HotTrackRowValue >= 0 Then
                        Griglia.Cursor = Cursors.Hand
                    Else
                        Griglia.Cursor = Cursors.Default
                    End If
                Catch ex As Exception

                End Try
            End If
        End Set
        Get
            Return HotTrackRowValue
        End Get
    End Property
    ''' <summary>
    ''' A left click on a data cell makes that row the current document. Filter and group rows are
    ''' ignored, and a click outside any cell clears DocumentoAttuale so the include and strike
    ''' actions refuse to run.
    ''' </summary>
    Private Sub VistaGriglia_MouseDown(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseDown
        Dim hit As GridHitInfo = CType(sender, GridView).CalcHitInfo(New Point(e.X, e.Y))
        If hit.InRowCell Then
            If VistaGriglia.IsFilterRow(hit.RowHandle) Then Exit Sub
            If VistaGriglia.IsGroupRow(hit.RowHandle) Then Exit Sub
            If e.Button = MouseButtons.Left Then
                Dim r As DataRow = VistaGriglia.GetDataRow(hit.RowHandle)
                If Not IsNothing(r) Then
                    RigaAttuale = r
                    VistaGriglia.RefreshRow(hit.RowHandle)
                    If Not IsNothing(DocumentoAttuale) Then
                        ' CaricaDocumento builds a new grid table and relinks only the rows it
                        ' shows, so the previous document's links are cleared here; without this,
                        ' later quantity updates would edit rows of a table no longer bound to the
                        ' grid.
                        For Each Riga In DocumentoAttuale.Righe
                            Riga.Riga = Nothing
                        Next
                    End If
                    DocumentoAttuale = CType(RigaAttuale("oggetto"), CSospeso.DatDocumento)
                    If Not CaricaDocumento(RigaAttuale("oggetto"), Errore) Then
                        VisualizzaErrore(Errore.MessaggioErrore)
                    End If


                End If
            End If
        Else

            DocumentoAttuale = Nothing
        End If
        hit = Nothing
    End Sub

    Private Sub VistaGriglia_MouseLeave(sender As Object, e As EventArgs) Handles VistaGriglia.MouseLeave
        HotTrackRow = Integer.MinValue
    End Sub
    ''' <summary>
    ''' Tracks which data row is under the mouse so the hover highlight and hand cursor follow it.
    ''' </summary>
    Private Sub VistaGriglia_MouseMove(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseMove
        Dim hit As GridHitInfo = Nothing
        ' find view under mouse
        hit = CType(sender, GridView).CalcHitInfo(New Point(e.X, e.Y))
        If hit.InRowCell Then
            HotTrackRow = hit.RowHandle
        Else
            HotTrackRow = Integer.MinValue
        End If
        hit = Nothing
    End Sub

    ''' <summary>
    ''' Clears the detail's DocumentiInSospeso reference and replaces every child control with a
    ''' full-size red error label, leaving the control without grids or buttons; the Dettaglio
    ''' setter calls it when no entry is accepted or setup throws.
    ''' </summary>
    Public Sub BloccaDocumenti()
        Dettaglio.DocumentiInSospeso = Nothing

        Dim L As New Label
        L.Font = New Font("Calibri", 18)

        L.Text = NT.TR("ERRORDSUSPEND") '"Errore impostazione tabella"
        L.ForeColor = Color.White
        L.BackColor = Color.IndianRed
        L.TextAlign = ContentAlignment.MiddleCenter

        Me.Controls.Clear()
        Me.Controls.Add(L)
        L.Dock = DockStyle.Fill


    End Sub

    ''' <summary>
    ''' Runs only for fields listed in CampiCollegamento that have a non-empty value. For each entry
    ''' linked to that field it rebuilds Elenco from the database and adds the documents to
    ''' ElencoDocumenti, then refreshes the upper grid unless BloccaAggiornamento is set; any
    ''' exception is swallowed.
    ''' </summary>
    Public Sub ValoreCambiato(Campo As CDati.CCampoControllo, Optional BloccaAggiornamento As Boolean = False)
        Try
            If CampiCollegamento.Contains(Campo.NomeCampo) Then
                If Not Campo.ValoreCampo = "" Then
                    ' The lower grid is unbound first because the document it showed may no longer
                    ' be listed.
                    Griglia2.DataSource = Nothing
                    Dim SQL As String = ""
                    For Each Elemento In Sospesi
                        If Elemento.CPCOL = Campo.NomeCampo Then
                            Elemento.Elenco.Clear()
                            ' Level 1: headers live in TACONF and rows in a separate TARE table,
                            ' linked by gguidp; configurations whose TACONF is "ddt" fall into
                            ' Case Else and find nothing.
                            If Not Elemento.OggettoBase("TACONF").ToString = Elemento.OggettoBase("TARE").ToString Then
                                Select Case True
                                    Case Not Elemento.OggettoBase("TACONF").ToString.ToLower = "ddt"
                                        Dim TabDB As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, Elemento.OggettoBase("TACONF").ToString)
                                        Dim SCampi As String = ""
                                        ' Label fields are selected too because DB.CreaTitolo
                                        ' builds the document title from them in
                                        ' AggiungiDocumento.
                                        For Each ET In TabDB.CampiEtichetta
                                            SCampi = SCampi & NT.NPAR(ET) & ","
                                        Next
                                        ' Keeps headers whose link field equals the new value, not
                                        ' deleted, with arc 0 and with the active level's dsq at
                                        ' or below 0, so a header with a positive dsq is no longer
                                        ' offered; an optional SQL entry is appended in
                                        ' parentheses.
                                        SQL = "SELECT " & SCampi & "gguid,dsc,dsp,dsq1,dsq2," & Elemento.OggettoBase("CPCONF").ToString & " FROM " & Elemento.OggettoBase("TACONF").ToString & " WHERE " & Elemento.OggettoBase("CPCONF").ToString & "='" & NT.CONVAP(Campo.ValoreCampo) & "' AND eli=0 and arc<9000 and dsq" & Elemento.LivelloQta.ToString & " <=0 AND arc=0"
                                        If Not Elemento.OggettoBase("SQL").ToString = "" Then
                                            SQL = SQL & " AND (" & Elemento.OggettoBase("SQL").ToString & ") order by ind"
                                        Else
                                            SQL = SQL & " order by ind"
                                        End If
                                        Dim TB As DataTable = NT.Sistema.Tabella(SQL)
                                        For Each Riga As DataRow In TB.Rows
                                            Dim D As CSospeso.DatDocumento = AggiungiDocumento(Elemento, Elemento.OggettoBase("TACONF").ToString, TabDB, Riga)
                                            If Not IsNothing(D) Then
                                                D.NomeTabella = Elemento.OggettoBase("TARE").ToString
                                                ' Stored for CaricaDocumento. It selects the
                                                ' header's rows still open at the active level: dsq
                                                ' below the starting quantity, dsq 0, or starting
                                                ' quantity 0.
                                                D.StringaSQL = "SELECT * FROM " & Elemento.OggettoBase("TARE").ToString & " WHERE gguidp='" & Riga("gguid") & "' AND eli = 0 and arc<9000 and (dsq" & Elemento.LivelloQta.ToString & " < " & NT.NPAR(Elemento.OggettoBase("TQTRE").ToString) & " or dsq" & Elemento.LivelloQta.ToString & " =0  or " & NT.NPAR(Elemento.OggettoBase("TQTRE").ToString) & "=0) ORDER BY ind"
                                                ElencoDocumenti.Add(D)
                                            End If
                                        Next

                                    Case Else

                                End Select
                            End If
                            ' Level 2: documents and rows share one table; a row without gguidp is
                            ' a header, and a row with gguidp is a line whose header sits in the
                            ' table named by its tap column.
                            If Elemento.OggettoBase("TACONF").ToString = Elemento.OggettoBase("TARE").ToString Then
                                Select Case True
                                    Case Not Elemento.OggettoBase("TACONF").ToString.ToLower = "ddt"
                                        Dim TabDB As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, Elemento.OggettoBase("TACONF").ToString)
                                        Dim SCampi As String = ""
                                        For Each ET In TabDB.CampiEtichetta
                                            SCampi = SCampi & NT.NPAR(ET) & ","
                                        Next
                                        SQL = "SELECT * FROM " & Elemento.OggettoBase("TACONF").ToString & " WHERE " & Elemento.OggettoBase("CPCONF").ToString & "='" & NT.CONVAP(Campo.ValoreCampo) & "' AND eli=0 and arc=0 and arc<9000 and (dsq" & Elemento.LivelloQta.ToString & " < " & NT.NPAR(Elemento.OggettoBase("TQTRE").ToString & " OR dsq" & Elemento.LivelloQta.ToString & "=0)")
                                        If Not Elemento.OggettoBase("SQL").ToString = "" Then
                                            SQL = SQL & " AND (" & Elemento.OggettoBase("SQL").ToString & ") order by ind"
                                        Else
                                            SQL = SQL & " order by ind"
                                        End If
                                        Dim TB As DataTable = NT.Sistema.Tabella(SQL)
                                        For Each Riga As DataRow In TB.Rows
                                            ' Header rows get a StringaSQL that loads their
                                            ' children later, without the quantity filter used at
                                            ' level 1.
                                            If Riga("gguidp") = "" Then
                                                Dim D As CSospeso.DatDocumento = AggiungiDocumento(Elemento, Elemento.OggettoBase("TACONF").ToString, TabDB, Riga)
                                                If Not IsNothing(D) Then
                                                    D.NomeTabella = Elemento.OggettoBase("TARE").ToString
                                                    D.StringaSQL = "SELECT * FROM " & Elemento.OggettoBase("TARE").ToString & " WHERE gguidp='" & Riga("gguid") & "' AND eli = 0 and arc<9000 ORDER BY ind"
                                                    ElencoDocumenti.Add(D)
                                                End If
                                            Else
                                                ' For a line, its header is read by gguidp from the
                                                ' tap table; AggiungiDocumento returns the existing
                                                ' DatDocumento when the same header was already
                                                ' found, so several lines collect under one
                                                ' document.
                                                Dim tdb As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, Riga("tap"))
                                                SCampi = ""
                                                For Each ET In tdb.CampiEtichetta
                                                    SCampi = SCampi & NT.NPAR(ET) & ","
                                                Next
                                                Dim tb2 As DataTable = NT.Sistema.Tabella("SELECT " & SCampi & "gguid,dsc,dsp,dsq1,dsq2 FROM " & Riga("tap") & " WHERE gguid='" & Riga("gguidp") & "'")

                                                ' The entry label becomes the label of the header's
                                                ' table, so the grouping text follows the last line
                                                ' processed.
                                                Elemento.Etichetta = DB.CreaCTabellaDB(NT.Sistema, Riga("tap")).EtichettaTabella
                                                For Each Riga2 In tb2.Rows
                                                    Dim D As CSospeso.DatDocumento = AggiungiDocumento(Elemento, Riga("tap"), tdb, Riga2)
                                                    If Not IsNothing(D) Then
                                                        D.NomeTabella = Elemento.OggettoBase("TARE").ToString
                                                        ' Marked as loaded because the line was added here
                                                        ' from the query result; CaricaDocumento will not
                                                        ' run a StringaSQL, which this path leaves empty.
                                                        D.RigheCaricate = True
                                                        AggiungiRiga(Elemento, D, Riga)
                                                        ElencoDocumenti.Add(D)
                                                    End If
                                                Next
                                            End If
                                        Next



                                    Case Else

                                End Select
                            End If
                        End If
                    Next
                    If Not BloccaAggiornamento Then
                        AggiornaSchermata()
                    End If

                End If
            End If
        Catch ex As Exception
            Dim msg As String = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Turns a database row into a DatRiga and appends it to the document. A row is skipped when
    ''' its starting quantity is 0 and dsq1 is 1, or when dsq2 is 1; SimpleButton3 writes exactly
    ''' these values when striking a zero-quantity row. Errors are shown and the row is dropped.
    ''' </summary>
    Private Sub AggiungiRiga(Sospeso As CSospeso, Documento As CSospeso.DatDocumento, Riga As DataRow)
        Try
            Dim OK As Boolean = True
            If (Riga(NT.NPAR(Sospeso.OggettoBase("TQTRE").ToString)) = 0 And Riga("dsq1") = 1) Or Riga("dsq2") = 1 Then
                OK = False
            End If
            If OK Then
                Dim Ri As New CSospeso.DatRiga
                Ri.GGUID = Riga("gguid")
                Ri.DSC = Riga("dsc")
                Ri.DSP = Riga("dsp")
                Ri.DSQ1 = Riga("dsq1")
                Ri.DSQ2 = Riga("dsq2")
                Ri.QtaUsata1 = Ri.DSQ1
                Ri.QtaUsata2 = Ri.DSQ2
                Ri.Tabella = Riga("tap")
                Ri.Eliminata1 = False
                Ri.Eliminata2 = False
                Ri.Documento = Documento
                Ri.Qta1 = Riga(NT.NPAR(Sospeso.OggettoBase("TQTRE").ToString))
                Ri.Qta2 = Ri.Qta1
                Ri.Tap = Riga("tap")
                ' ContainsKey checks keep a field named twice in the mapping from raising a
                ' duplicate-key error.
                For Each C As CDati.CCampo In Sospeso.Campi
                    If Not Ri.Valori.ContainsKey(C.NomeCampo) Then Ri.Valori.Add(C.NomeCampo, Riga(C.NomeCampo))
                    If C.TipoCampo = CDati.TipoCampo.SottoTabella AndAlso Not Ri.Valori.ContainsKey("gguid_" & C.NomeCampo) Then Ri.Valori.Add("gguid_" & C.NomeCampo, Riga("gguid_" & C.NomeCampo))
                    If C.TipoCampo = CDati.TipoCampo.Albero AndAlso Not Ri.Valori.ContainsKey("gguid_" & C.NomeCampo) Then Ri.Valori.Add("gguid_" & C.NomeCampo, Riga("gguid_" & C.NomeCampo))
                    If C.TipoCampo = CDati.TipoCampo.PosizioneGeografica Then
                        If Not Ri.Valori.ContainsKey("dat_" & C.NomeCampo) Then Ri.Valori.Add("dat_" & C.NomeCampo, Riga("dat_" & C.NomeCampo))
                        If Not Ri.Valori.ContainsKey("lat_" & C.NomeCampo) Then Ri.Valori.Add("lat_" & C.NomeCampo, Riga("lat_" & C.NomeCampo))
                        If Not Ri.Valori.ContainsKey("lng_" & C.NomeCampo) Then Ri.Valori.Add("lng_" & C.NomeCampo, Riga("lng_" & C.NomeCampo))
                    End If
                Next

                Documento.Righe.Add(Ri)
            End If

        Catch ex As Exception
            VisualizzaErrore(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the document already in Elenco for the same table and gguid, or creates, registers
    ''' and returns a new one. It returns Nothing when tabelladb is Nothing, when the row is the
    ''' detail's own record, or when reading the row fails.
    ''' </summary>
    Private Function AggiungiDocumento(Sospeso As CSospeso, NomeTabella As String, tabelladb As CDati.CTabellaDB, Riga As DataRow) As CSospeso.DatDocumento
        Try
            For Each D As CSospeso.DatDocumento In Sospeso.Elenco
                If D.Tabella = NomeTabella And D.GGUID = Riga("gguid") Then
                    Return D
                End If
            Next
            ' Comparing with Dettaglio.GGUID keeps the record being edited out of its own pending
            ' list.
            If Not IsNothing(tabelladb) And Not Dettaglio.GGUID = Riga("gguid") Then
                Dim D As New CSospeso.DatDocumento
                D.GGUID = Riga("gguid")
                D.DSC = Riga("dsc")
                D.DSP = Riga("dsp")
                D.DSQ1 = Riga("dsq1")
                D.DSQ2 = Riga("dsq2")
                D.Tabella = NomeTabella
                D.Etichetta = DB.CreaTitolo(NT.Sistema, NomeTabella, Riga)
                D.Sospeso = Sospeso

                Sospeso.Elenco.Add(D)
                Return D
            End If
        Catch ex As Exception
            VisualizzaErrore(ex.Message)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds every upper-grid row from the Elenco lists inside Begin/EndDataUpdate, so the grid
    ''' repaints once. VI records whether any document exists and chooses between the grid layout
    ''' and the "none found" message; the lower grid loses its columns until a document is clicked.
    ''' </summary>
    Public Sub AggiornaSchermata()

        BloccaCaricamento = True

        Dim VI As Boolean = False
        VistaGriglia.BeginDataUpdate()


        Dim DocsRR As DataTable = Griglia.DataSource

        DocsRR.Rows.Clear()

        For Each Elemento In Sospesi
            If Elemento.Elenco.Count > 0 Then

                For Each D In Elemento.Elenco
                    Dim R = DocsRR.NewRow
                    ' Every rebuilt row starts unchecked, so selections made for SimpleButton5 are
                    ' lost on each refresh.
                    R("c") = False
                    R("etichetta") = Elemento.Etichetta
                    R("documento") = D.Etichetta
                    R("oggetto") = D
                    DocsRR.Rows.Add(R)
                    VI = True
                Next
            End If
        Next
        VistaGriglia.EndDataUpdate()
        If Not VI Then
            TableLayoutPanel1.ColumnStyles(0).Width = 0
            TableLayoutPanel1.ColumnStyles(1).Width = 0
            TableLayoutPanel1.ColumnStyles(2).Width = 100
            Label1.Text = NT.TR("NODSUSPEND") ' "Nessun documento in sospeso trovato."
        Else
            TableLayoutPanel1.ColumnStyles(0).Width = 250
            TableLayoutPanel1.ColumnStyles(1).Width = 100
            TableLayoutPanel1.ColumnStyles(2).Width = 0
            Label1.Text = NT.TR("")
            VistaGriglia.ExpandAllGroups()
        End If


        VistaGriglia2.Columns.Clear()

        BloccaCaricamento = False
    End Sub

    ''' <summary>
    ''' Shows the document's rows in the lower grid and returns True, or sets E094 and returns
    ''' False. The grid table takes the NomeTabella schema plus three helper columns; rows are read
    ''' from the database only on the first call for the document, and rows already used up at the
    ''' active level are left out.
    ''' </summary>
    Public Function CaricaDocumento(Documento As CSospeso.DatDocumento, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ' Only the column layout of NomeTabella is wanted; the rows are cleared right after,
            ' so the result set does not matter.
            Dim TBARounfsd As DataTable = NT.Sistema.Tabella("SELECT * FROM " & Documento.NomeTabella & " WHERE gguid='XXX' AND eli=0")
            Dim C As DataColumn
            TBARounfsd.Rows.Clear()

            C = New DataColumn
            ' xxqtausataxx and xxqtausabilexx hold the used and remaining quantity of each row,
            ' and xxoggettoxx the DatRiga itself; the include methods read all three from the
            ' selected grid rows.
            C.ColumnName = "xxqtausataxx"
            C.DataType = Type.GetType("System.Single")
            TBARounfsd.Columns.Add(C)

            C = New DataColumn
            C.ColumnName = "xxqtausabilexx"
            C.DataType = Type.GetType("System.Single")
            TBARounfsd.Columns.Add(C)

            C = New DataColumn
            C.ColumnName = "xxoggettoxx"
            C.DataType = Type.GetType("System.Object")
            TBARounfsd.Columns.Add(C)

            VistaGriglia2.Columns.Clear()

            Dim Col As GridColumn
            Dim ColQta As GridColumn = Nothing


            For Each CA As CDati.CCampo In Documento.Sospeso.Campi
                If CA.VisualizzaColonna Then
                    Col = DB.AggiungiColonnaGriglia(NT.Sistema, VistaGriglia2, Nothing, CA, False, errore, True)
                    Col.AppearanceCell.BackColor = Color.White
                    Col.OptionsColumn.AllowEdit = False
                    ' Remembers the column of the target quantity field so it can be pinned and
                    ' coloured next to the two quantity columns.
                    If CA.NomeCampo = Documento.Sospeso.CampoQtaTabella Then ColQta = Col
                End If
            Next

            Col = DB.AggiungiColonnaGriglia(NT.Sistema, VistaGriglia2, Nothing, New CDati.CCampo(CDati.TipoCampo.NumeroVirgola, "xxqtausabilexx", "Qta Usabile", 100), True, errore, True)
            Col.Fixed = FixedStyle.Right
            Col.AppearanceCell.BackColor = Color.LightYellow

            Col = DB.AggiungiColonnaGriglia(NT.Sistema, VistaGriglia2, Nothing, New CDati.CCampo(CDati.TipoCampo.NumeroVirgola, "xxqtausataxx", "Qta Usata", 100), False, errore, True)
            Col.Fixed = FixedStyle.Right
            Col.AppearanceCell.BackColor = Color.Lavender

            If Not IsNothing(ColQta) Then
                ColQta.Fixed = FixedStyle.Right
                ColQta.AppearanceCell.BackColor = Color.LavenderBlush
            End If

            ' Rows are fetched once per document; later calls rebuild the grid from the cached
            ' Righe, so in-memory quantity changes survive reloads.
            If Not Documento.RigheCaricate Then

                Dim TB As DataTable = NT.Sistema.Tabella(Documento.StringaSQL)
                For Each Riga As DataRow In TB.Rows
                    AggiungiRiga(Documento.Sospeso, Documento, Riga)
                Next

                Documento.RigheCaricate = True
            End If

            For Each Riga As CSospeso.DatRiga In Documento.Righe
                If Documento.Sospeso.LivelloQta = 1 Then
                    If Not Riga.Eliminata1 Then
                        Dim R As DataRow = TBARounfsd.NewRow
                        ' Defaults are applied first so columns not covered by Valori still hold
                        ' valid values before the row is added.
                        DB.RigaConValoriDefault(TBARounfsd.TableName, R, NT.Sistema, errore)

                        R("gguid") = Riga.GGUID
                        R("tap") = Riga.Tap
                        Dim CC As New List(Of String)(Riga.Valori.Keys)
                        For Each CR As String In CC
                            R(CR) = Riga.Valori(CR)
                        Next

                        R("xxqtausataxx") = Riga.QtaUsata1
                        ' Usable is what remains: Qta1 10 with QtaUsata1 4 shows 4 used and 6
                        ' usable; the DatRiga keeps a link to this row so later updates can edit
                        ' or remove it.
                        R("xxqtausabilexx") = Riga.Qta1 - Riga.QtaUsata1
                        R("xxoggettoxx") = Riga
                        Riga.Riga = R
                        TBARounfsd.Rows.Add(R)
                    End If
                ElseIf Documento.Sospeso.LivelloQta = 2 Then
                    If Not Riga.Eliminata2 Then
                        Dim R As DataRow = TBARounfsd.NewRow
                        DB.RigaConValoriDefault(TBARounfsd.TableName, R, NT.Sistema, errore)

                        R("gguid") = Riga.GGUID
                        R("tap") = Riga.Tap
                        Dim CC As New List(Of String)(Riga.Valori.Keys)
                        For Each CR As String In CC
                            R(CR) = Riga.Valori(CR)
                        Next

                        R("xxqtausataxx") = Riga.QtaUsata2
                        R("xxqtausabilexx") = Riga.Qta2 - Riga.QtaUsata2
                        R("xxoggettoxx") = Riga
                        Riga.Riga = R
                        TBARounfsd.Rows.Add(R)
                    End If

                End If

            Next
            Griglia2.DataSource = TBARounfsd

            Return True
        Catch ex As Exception
            errore.CodiceErrore = "E094"
            errore.MessaggioErrore = ex.Message

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Selected lower-grid rows get the selection colours, except the quantity columns, which keep
    ''' their fixed colours so the amounts stay readable; the ind column is painted green instead.
    ''' </summary>
    Private Sub VistaGriglia2_RowCellStyle(sender As Object, e As RowCellStyleEventArgs) Handles VistaGriglia2.RowCellStyle
        Try
            If VistaGriglia.IsFilterRow(e.RowHandle) Then
                e.Appearance.BackColor = NT.ColoreFiltro
                Exit Sub
            End If
            If IsNothing(DocumentoAttuale) Then Exit Sub

            If VistaGriglia2.IsRowSelected(e.RowHandle) Then
                If e.Column.FieldName = "ind" Then
                    e.Appearance.BackColor = Color.LightGreen
                    e.Appearance.ForeColor = Color.Black
                ElseIf Not e.Column.FieldName = DocumentoAttuale.Sospeso.CampoQtaTabella AndAlso
                    Not e.Column.FieldName = "xxqtausataxx" AndAlso
                    Not e.Column.FieldName = "xxqtausabilexx" Then
                    e.Appearance.BackColor = NT.ColoreSelezioneSfondoRiga
                    e.Appearance.ForeColor = NT.ColoreSelezioneTestoRiga
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Colour order for the upper grid: filter row, then nothing for group rows, then the hover
    ''' colour, and pink for the current document only when the row is not hovered.
    ''' </summary>
    Private Sub VistaGriglia_RowCellStyle(sender As Object, e As RowCellStyleEventArgs) Handles VistaGriglia.RowCellStyle
        Try
            If VistaGriglia.IsFilterRow(e.RowHandle) Then
                e.Appearance.BackColor = NT.ColoreFiltro
                Exit Sub
            End If
            If VistaGriglia.IsGroupRow(e.RowHandle) Then
                Exit Sub
            End If
            If e.RowHandle = HotTrackRow Then
                e.Appearance.BackColor = NT.ColoreFocusSfondoRiga
                Exit Sub
            End If

            Dim rTABrows As DataRow = VistaGriglia.GetDataRow(e.RowHandle)
            If Not IsNothing(rTABrows) AndAlso rTABrows.Equals(RigaAttuale) Then
                e.Appearance.BackColor = Color.LightPink
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking a row includes it at once with expression recalculation; a Nothing result is
    ''' reported only when the error code differs from E000, otherwise the row is repainted with its
    ''' new amounts.
    ''' </summary>
    Private Sub VistaGriglia2_DoubleClick(sender As Object, e As EventArgs) Handles VistaGriglia2.DoubleClick
        Dim hit As GridHitInfo = CType(sender, GridView).CalcHitInfo(VistaGriglia2.GridControl.PointToClient(MousePosition))
        If hit.InRowCell Then
            Dim r As DataRow = VistaGriglia2.GetDataRow(hit.RowHandle)
            If Not IsNothing(r) Then
                If IsNothing(Me.AggiungiRigaADocumento(r, Errore, True)) And Errore.CodiceErrore <> "E000" Then
                    VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                Else
                    VistaGriglia2.RefreshRow(hit.RowHandle)
                End If
            End If
        End If
        hit = Nothing
    End Sub

    ''' <summary>
    ''' Same as the full overload, using the document chosen in the upper grid.
    ''' </summary>
    Public Function AggiungiRigaADocumento(Riga As DataRow, ByRef errore As CPocketSell.CErrore, Optional CalcolaEspressioni As Boolean = True) As DataRow
        Return AggiungiRigaADocumento(Riga, DocumentoAttuale, errore, CalcolaEspressioni)
    End Function

    ''' <summary>
    ''' Merges several lower-grid rows into one new target row and records all their gguids in its
    ''' JSON. The new row is added before any checks, so an empty list still leaves one blank row
    ''' and returns True. It returns False with E095, E096 or E097 on a missing mapping, conflicting
    ''' values or an exception.
    ''' </summary>
    Public Function AggiungiUnicaVoceADocumento(Righe As List(Of DataRow), Documento As CSospeso.DatDocumento, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dim NR As DataRow = Documento.Sospeso.Tabella.AggiungiRiga(True)
            If IsNothing(NR) Then
                Return False
            End If

            If Righe.Count = 0 Then
                Return True
            End If

            'cosa aggiungo?
            Dim MatriceSospeso As JArray = Documento.Sospeso.OggettoBase("ABBIA")
            If IsNothing(MatriceSospeso) Then
                errore.CodiceErrore = "E095"
                errore.MessaggioErrore = NT.TR("NOMATCHESDSUSPEND") '"Nessun legame trovato"
                Return False
            End If

            Dim CampiUnici As New List(Of String)

            For Each JO As JObject In MatriceSospeso
                If CInt(JO("u")) = 1 Then
                    CampiUnici.Add(NT.NPAR(JO("FROM").ToString))
                End If
            Next

            ' Every pair of rows is compared for each unique field; the first difference stops
            ' with E096 and names the field.
            For Each Unico In CampiUnici
                For Each R1 In Righe
                    For Each R2 In Righe
                        If Not R1.Equals(R2) Then
                            If Not R1(Unico) = R2(Unico) Then
                                errore.CodiceErrore = "E096"
                                errore.MessaggioErrore = NT.TR("ERRORPOLINGDSUSPEND") & " (" & Unico & ")"

                                Return False
                            End If
                        End If
                    Next
                Next
            Next


            'somme

            Dim CampiSomma As New List(Of String)

            For Each JO As JObject In MatriceSospeso
                If CInt(JO("s")) = 1 Then
                    CampiSomma.Add(NT.NPAR(JO("FROM").ToString))
                End If
            Next

            'copia indietro...

            Dim CampiCopiati As New List(Of String)
            Dim DBCopia As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, Documento.Sospeso.OggettoBase("TAAR").ToString)

            For Each JO As JObject In MatriceSospeso
                Dim TO1 As String = NT.NPAR(JO("TO").ToString)
                Dim FROM1 As String = NT.NPAR(JO("FROM").ToString)
                If Not TO1 = "" And Not FROM1 = "" Then
                    For Each r1 In Righe
                        Dim Sommare As Boolean = False
                        'ControlloSomme
                        If Documento.Sospeso.Tabella.ElencoCampi(FROM1).TipoCampo = CDati.TipoCampo.NumeroIntero Or
                        Documento.Sospeso.Tabella.ElencoCampi(FROM1).TipoCampo = CDati.TipoCampo.NumeroVirgola Or
                        Documento.Sospeso.Tabella.ElencoCampi(FROM1).TipoCampo = CDati.TipoCampo.Valuta Then
                            Sommare = True
                        End If
                        If Sommare Then
                            If CampiSomma.Contains(FROM1) Then
                                ' Summed fields add each row's value to the new row's current
                                ' value: with a starting value of 0 and rows of 2 and 3 the result
                                ' is 5; other numeric fields take the first row's value only.
                                NR(TO1) = NR(TO1) + r1(FROM1)
                            Else
                                If Not CampiCopiati.Contains(TO1) Then
                                    NR(TO1) = r1(FROM1)
                                    CampiCopiati.Add(TO1)
                                End If
                            End If
                        Else
                            If Not CampiCopiati.Contains(TO1) Then
                                NR(TO1) = r1(FROM1)
                                ' A copied SottoTabella value triggers CambioValoriRiga so the
                                ' fields that depend on it in the target row are filled too.
                                If DBCopia.Campi(FROM1).TipoCampo = CDati.TipoCampo.SottoTabella Then
                                    Documento.Sospeso.Tabella.CambioValoriRiga(DB.CreaCCampoControllo(DBCopia.Campi(FROM1)), NR, False)
                                End If
                                CampiCopiati.Add(TO1)
                            End If
                        End If
                    Next
                End If
            Next

            ' The merged row always has quantity 1 and the document title as its description,
            ' whatever quantities the source rows carry.
            NR(Documento.Sospeso.CampoQtaTabella) = 1
            NR(Documento.Sospeso.CampoDescrizione) = Documento.Etichetta

            NR("tap") = Righe(0)("tap")

            ' The JSON keeps the source table (NT), quantity field (C), archive index (ARC), level
            ' (LV) and, in GU, one entry per source row with its gguid and the quantity taken at
            ' the active level; AggiungiRigaADocumento and the sync methods read it back.
            Dim JO2 As New JObject
            JO2.Add("NT", Documento.NomeTabella)
            JO2.Add("C", Documento.Sospeso.CampoQtaTabella)
            JO2.Add("ARC", Documento.Sospeso.IndiceArchivio)
            JO2.Add("LV", Documento.Sospeso.LivelloQta)
            Dim gu As New JArray
            JO2.Add("GU", gu)

            For Each Riga2 In Righe
                Dim JO3 As New JObject
                JO3.Add("G", CStr(Riga2("gguid")))
                JO3.Add("Q1", 0)
                JO3.Add("Q2", 0)
                If Documento.Sospeso.LivelloQta = 1 Then
                    JO3("Q1") = CSng(Riga2("xxqtausabilexx"))
                ElseIf Documento.Sospeso.LivelloQta = 2 Then
                    JO3("Q2") = CSng(Riga2("xxqtausabilexx"))
                End If
                gu.Add(JO3)
                Dim D As CSospeso.DatRiga = Riga2("xxoggettoxx")

                If Documento.Sospeso.LivelloQta = 1 Then
                    ' The row's used quantity becomes its usable amount and is capped at Qta. When
                    ' it reaches Qta the row is marked used up and leaves the grid; otherwise the
                    ' grid shows used plus usable, for example 4 + 6 = 10.
                    D.QtaUsata1 = Riga2("xxqtausabilexx")
                    If D.QtaUsata1 >= D.Qta1 Then
                        D.Eliminata1 = True
                        D.QtaUsata1 = D.Qta1
                    Else
                        D.Eliminata1 = False
                    End If
                    If D.QtaUsata1 < 0 Then
                        D.QtaUsata1 = 0
                    End If
                    If Not IsNothing(D.Riga) Then
                        If D.Eliminata1 Then
                            D.Riga.Table.Rows.Remove(D.Riga)
                        Else
                            D.Riga("xxqtausataxx") = D.Riga("xxqtausataxx") + D.Riga("xxqtausabilexx")
                        End If
                    End If

                ElseIf Documento.Sospeso.LivelloQta = 2 Then
                    D.QtaUsata2 = Riga2("xxqtausabilexx")
                    If D.QtaUsata2 >= D.Qta2 Then
                        D.Eliminata2 = True
                        D.QtaUsata2 = D.Qta2
                    Else
                        D.Eliminata2 = False
                    End If
                    If D.QtaUsata2 < 0 Then
                        D.QtaUsata2 = 0
                    End If
                    If Not IsNothing(D.Riga) Then
                        If D.Eliminata2 Then
                            D.Riga.Table.Rows.Remove(D.Riga)
                        Else
                            D.Riga("xxqtausataxx") = D.Riga("xxqtausataxx") + D.Riga("xxqtausabilexx")
                        End If
                    End If

                End If


                ' Only the first source row of a merge is kept as RigaDocumento, because
                ' AggiungiRigaUsata keys on document and target row.
                AggiungiRigaUsata(Documento, NR, D)


            Next
            NR("dsc") = JsonConvert.SerializeObject(JO2)

            Documento.Sospeso.Tabella.ForzaRicalcoloEspressioniRiga(NR, errore, True)
            ' BLOCCAMODATT is raised around the detail recalculation and lowered afterwards, so it
            ' stays raised if CalcolaEspressioniDettaglio throws.
            Dettaglio.BLOCCAMODATT = True
            If Not CE.CalcolaEspressioniDettaglio(Dettaglio, errore) Then
                VisualizzaErrore(errore.MessaggioErrore)
            End If
            Dettaglio.BLOCCAMODATT = False
        Catch ex As Exception
            errore.CodiceErrore = "E097"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Includes one lower-grid row in the target table and returns the target row it changed or
    ''' created. Nothing comes back when the document or row is Nothing, when a new row cannot be
    ''' added, when a Ripartitore fails, or on an exception (E098). With CalcolaEspressioni False
    ''' nothing is recalculated and a used-up new row stays in the grid, so batch callers do both.
    ''' </summary>
    Public Function AggiungiRigaADocumento(Riga As DataRow, Documento As CSospeso.DatDocumento, ByRef errore As CPocketSell.CErrore, Optional CalcolaEspressioni As Boolean = True) As DataRow
        errore.Reset()
        Try
            If IsNothing(Documento) Then Return Nothing
            If IsNothing(Riga) Then Return Nothing

            ' The title row is added once per document, and only when both a description field and
            ' a document title exist.
            If Not Documento.Sospeso.CampoDescrizione = "" And Not Documento.Etichetta = "" And IsNothing(Documento.RigaDescrittiva) Then
                Documento.RigaDescrittiva = Documento.Sospeso.Tabella.AggiungiRiga(False)
                Documento.RigaDescrittiva(Documento.Sospeso.CampoDescrizione) = Documento.Etichetta
            End If
            Dim trovata As Boolean = False
            Dim Ritorno As DataRow = Nothing
            ' Looks for a target row whose JSON already lists this source gguid; such a row is
            ' topped up instead of adding a second one.
            For Each RigaTabella As DataRow In Documento.Sospeso.Tabella.TabellaDati.Rows
                Dim JObj As JObject = JsonConvert.DeserializeObject(Of JObject)(RigaTabella("dsc"))
                If Not IsNothing(JObj) Then
                    Dim JArr As JArray = JObj("GU")
                    If Not IsNothing(JArr) Then
                        For Each jv2 As JObject In JArr
                            If jv2("G") = Riga("gguid") Then
                                Dim DR As CSospeso.DatRiga = Riga("xxoggettoxx")
                                trovata = True
                                Ritorno = RigaTabella
                                ' Adds the usable amount to the existing quantity and caps it at
                                ' the source row's starting quantity: 4 plus 6 with a start of 8
                                ' becomes 8.
                                Ritorno(Documento.Sospeso.CampoQtaTabella) = Ritorno(Documento.Sospeso.CampoQtaTabella) + Riga("xxqtausabilexx")
                                If Ritorno(Documento.Sospeso.CampoQtaTabella) > Riga(Documento.Sospeso.CampoQtaPartenza) Then
                                    Ritorno(Documento.Sospeso.CampoQtaTabella) = Riga(Documento.Sospeso.CampoQtaPartenza)
                                End If
                                ' Tells the target table that the quantity changed so its
                                ' dependent values are updated.
                                Documento.Sospeso.Tabella.CambioValoriRiga(Documento.Sospeso.Tabella.ElencoCampi(Documento.Sospeso.CampoQtaTabella), Ritorno, True)
                                If Documento.Sospeso.LivelloQta = 1 Then
                                    ' The JSON and the source row record the new total; the row is
                                    ' marked used up only when the total exceeds Qta, which the
                                    ' cap above usually prevents.
                                    jv2("Q1") = CSng(Ritorno(Documento.Sospeso.CampoQtaTabella))
                                    DR.QtaUsata1 = Ritorno(Documento.Sospeso.CampoQtaTabella)
                                    If DR.QtaUsata1 > DR.Qta1 Then
                                        DR.Eliminata1 = True
                                    Else
                                        DR.Eliminata1 = False
                                    End If
                                    If DR.QtaUsata1 < 0 Then
                                        DR.QtaUsata1 = 0
                                    End If
                                    If Not IsNothing(DR.Riga) Then
                                        If DR.Eliminata1 Then
                                            DR.Riga.Table.Rows.Remove(DR.Riga)
                                        Else
                                            DR.Riga("xxqtausataxx") = DR.Riga("xxqtausataxx") + DR.Riga("xxqtausabilexx")
                                        End If
                                    End If

                                ElseIf Documento.Sospeso.LivelloQta = 2 Then
                                    jv2("Q2") = CSng(Ritorno(Documento.Sospeso.CampoQtaTabella))
                                    DR.QtaUsata2 = Ritorno(Documento.Sospeso.CampoQtaTabella)
                                    If DR.QtaUsata2 > DR.Qta2 Then
                                        DR.Eliminata2 = True
                                    Else
                                        DR.Eliminata2 = False
                                    End If
                                    If DR.QtaUsata2 < 0 Then
                                        DR.QtaUsata2 = 0
                                    End If
                                    If Not IsNothing(DR.Riga) Then
                                        If DR.Eliminata2 Then
                                            DR.Riga.Table.Rows.Remove(DR.Riga)
                                        Else
                                            DR.Riga("xxqtausataxx") = DR.Riga("xxqtausataxx") + DR.Riga("xxqtausabilexx")
                                        End If
                                    End If

                                End If
                                Ritorno("dsc") = JsonConvert.SerializeObject(JObj)
                                AggiungiRigaUsata(Documento, Ritorno, Riga("xxoggettoxx"))
                                Exit For
                            End If
                        Next
                    End If

                End If

                If Not IsNothing(Ritorno) Then Exit For
            Next

            ' No target row lists this source yet, so a new one is added and filled from the ABBI
            ' mapping, TO column from FROM column.
            If Not trovata Then
                Dim DBCopia As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, Documento.Sospeso.OggettoBase("TAAR").ToString)

                Ritorno = Documento.Sospeso.Tabella.AggiungiRiga(False)
                If IsNothing(Ritorno) Then
                    Return Nothing
                Else
                    Dim MatriceSospeso As JArray = Documento.Sospeso.OggettoBase("ABBI")
                    Dim TO1 As String = ""
                    Dim FROM1 As String = ""
                    For Each JOCampo As JObject In MatriceSospeso
                        TO1 = NT.NPAR(JOCampo("TO").ToString)
                        FROM1 = NT.NPAR(JOCampo("FROM").ToString)
                        If Not TO1 = "" And Not FROM1 = "" Then
                            Ritorno(TO1) = Riga(FROM1)
                            ' Albero, PosizioneGeografica and SottoTabella fields carry companion
                            ' columns; each is copied only when both tables have it, so a missing
                            ' companion column does not throw.
                            If DBCopia.Campi(FROM1).TipoCampo = CDati.TipoCampo.Albero Then
                                If Ritorno.Table.Columns.Contains("gguid_" & TO1) And Riga.Table.Columns.Contains("gguid_" & FROM1) Then
                                    Ritorno("gguid_" & TO1) = Riga("gguid_" & FROM1)
                                End If
                            End If
                            If DBCopia.Campi(FROM1).TipoCampo = CDati.TipoCampo.PosizioneGeografica Then
                                If Ritorno.Table.Columns.Contains("dat_" & TO1) And Riga.Table.Columns.Contains("dat_" & FROM1) Then
                                    Ritorno("dat_" & TO1) = Riga("dat_" & FROM1)
                                End If

                                If Ritorno.Table.Columns.Contains("lat_" & TO1) And Riga.Table.Columns.Contains("lat_" & FROM1) Then
                                    Ritorno("lat_" & TO1) = Riga("lat_" & FROM1)
                                End If
                                If Ritorno.Table.Columns.Contains("lng_" & TO1) And Riga.Table.Columns.Contains("lng_" & FROM1) Then
                                    Ritorno("lng_" & TO1) = Riga("lng_" & FROM1)
                                End If
                            End If
                            If DBCopia.Campi(FROM1).TipoCampo = CDati.TipoCampo.SottoTabella Then
                                If Ritorno.Table.Columns.Contains("gguid_" & TO1) And Riga.Table.Columns.Contains("gguid_" & FROM1) Then
                                    Ritorno("gguid_" & TO1) = Riga("gguid_" & FROM1)
                                End If
                                Documento.Sospeso.Tabella.CambioValoriRiga(DB.CreaCCampoControllo(DBCopia.Campi(FROM1)), Ritorno, False)
                            End If
                        End If
                    Next
                    ' The new row takes the whole usable amount, and its JSON lists just this
                    ' source row with that amount at the active level.
                    Ritorno(Documento.Sospeso.CampoQtaTabella) = Riga("xxqtausabilexx")
                    Ritorno("tap") = Riga("tap")
                    Dim JO As New JObject
                    JO.Add("C", Documento.Sospeso.CampoQtaTabella)
                    JO.Add("NT", Documento.NomeTabella)
                    JO.Add("ARC", Documento.Sospeso.IndiceArchivio)
                    JO.Add("LV", Documento.Sospeso.LivelloQta)
                    Dim JArr As New JArray
                    Dim JO2 As New JObject
                    JO2.Add("G", CStr(Riga("gguid")))
                    JO2.Add("Q1", 0)
                    JO2.Add("Q2", 0)
                    If Documento.Sospeso.LivelloQta = 1 Then
                        JO2("Q1") = CSng(Riga("xxqtausabilexx"))
                    ElseIf Documento.Sospeso.LivelloQta = 2 Then
                        JO2("Q2") = CSng(Riga("xxqtausabilexx"))
                    End If
                    JArr.Add(JO2)

                    JO.Add("GU", JArr)
                    Ritorno("dsc") = JsonConvert.SerializeObject(JO)

                    Dim D As CSospeso.DatRiga = Riga("xxoggettoxx")

                    If Documento.Sospeso.LivelloQta = 1 Then
                        ' The used quantity becomes the copied amount, capped at Qta; reaching Qta
                        ' marks the row used up, which removes it from the grid only when
                        ' CalcolaEspressioni is True.
                        D.QtaUsata1 = Ritorno(Documento.Sospeso.CampoQtaTabella)
                        If D.QtaUsata1 >= D.Qta1 Then
                            D.Eliminata1 = True
                            D.QtaUsata1 = D.Qta1
                        Else
                            D.Eliminata1 = False
                        End If
                        If D.QtaUsata1 < 0 Then
                            D.QtaUsata1 = 0
                        End If
                        If Not IsNothing(D.Riga) Then
                            If D.Eliminata1 Then
                                If CalcolaEspressioni Then
                                    D.Riga.Table.Rows.Remove(D.Riga)
                                End If
                            Else
                                D.Riga("xxqtausataxx") = D.Riga("xxqtausataxx") + D.Riga("xxqtausabilexx")
                            End If
                        End If

                    ElseIf Documento.Sospeso.LivelloQta = 2 Then
                        D.QtaUsata2 = Ritorno(Documento.Sospeso.CampoQtaTabella)
                        If D.QtaUsata2 >= D.Qta2 Then
                            D.Eliminata2 = True
                            D.QtaUsata2 = D.Qta2
                        Else
                            D.Eliminata2 = False
                        End If
                        If D.QtaUsata2 < 0 Then
                            D.QtaUsata2 = 0
                        End If
                        If Not IsNothing(D.Riga) Then
                            If D.Eliminata2 Then
                                If CalcolaEspressioni Then
                                    D.Riga.Table.Rows.Remove(D.Riga)
                                End If
                            Else
                                D.Riga("xxqtausataxx") = D.Riga("xxqtausataxx") + D.Riga("xxqtausabilexx")
                            End If
                        End If

                    End If

                    AggiungiRigaUsata(Documento, Ritorno, D)
                End If

            End If

            ' Recalculates the new or changed row, then the detail, then gives each Ripartitore
            ' its date field; batch callers pass False and do this once at the end.
            If CalcolaEspressioni Then
                Documento.Sospeso.Tabella.ForzaRicalcoloEspressioniRiga(Ritorno, errore, True)
                Dettaglio.BLOCCAMODATT = True
                If Not CE.CalcolaEspressioniDettaglio(Dettaglio, errore) Then
                    VisualizzaErrore(errore.MessaggioErrore)
                End If
                For Each Ripartitore In Dettaglio.Ripartitori
                    If Not Ripartitore.ValoreCambiato(Dettaglio.ElencoCampi(Ripartitore.CampoData), errore) Then Return Nothing
                Next
                Dettaglio.BLOCCAMODATT = False
            End If
            Return Ritorno

        Catch ex As Exception
            errore.CodiceErrore = "E098"
            errore.MessaggioErrore = ex.Message
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Registers a link between a source document and a target row unless one exists for the same
    ''' document gguid and target row; a later call for that pair keeps the first RigaDocumento.
    ''' </summary>
    Public Sub AggiungiRigaUsata(Documento As CSospeso.DatDocumento, RigaTabella As DataRow, RigaDocumento As CSospeso.DatRiga)
        Dim RigaU As CRigaUsata = Nothing
        For Each R As CRigaUsata In RigheUsate
            If R.Documento.GGUID = Documento.GGUID And R.RigaArrivo.Equals(RigaTabella) Then
                RigaU = R
                Exit For
            End If
        Next
        If IsNothing(RigaU) Then
            RigaU = New CRigaUsata
            RigaU.Documento = Documento
            RigaU.RigaArrivo = RigaTabella
            RigaU.RigaDocumento = RigaDocumento
            RigheUsate.Add(RigaU)
        End If
    End Sub

    ''' <summary>
    ''' Called when a target field changes. It acts only on the quantity fields listed in CampiQTA,
    ''' as lowercase "table|field", and only on rows whose JSON lists exactly one source row, so
    ''' merged rows are not synced back.
    ''' </summary>
    Public Sub ModificatoValoreTabella(Dettaglio As IDettaglio, Tabella As CTabella, Campo As CDati.CCampoControllo, Riga As DataRow)
        If CampiQTA.Contains(LCase(Tabella.NomeTabella & "|" & Campo.NomeCampo)) Then
            Dim JObj As JObject = JsonConvert.DeserializeObject(Of JObject)(Riga("dsc"))
            If Not IsNothing(JObj) Then
                Dim JArr As JArray = JObj("GU")
                If Not IsNothing(JArr) Then
                    If JArr.Count = 1 Then
                        For Each jv2 As JObject In JArr
                            For Each D As CSospeso.DatDocumento In ElencoDocumenti
                                For Each R As CSospeso.DatRiga In D.Righe
                                    If jv2("G").ToString = R.GGUID Then
                                        If D.Sospeso.LivelloQta = 1 Then
                                            ' The source row's used quantity follows the edited
                                            ' quantity, capped at Qta: with Qta1 10 an edit to 12
                                            ' gives 10 and marks the row used up, while 7 keeps it
                                            ' open and writes 7 into the JSON.
                                            R.QtaUsata1 = Riga(R.Documento.Sospeso.CampoQtaTabella)
                                            If R.QtaUsata1 > R.Qta1 Then
                                                R.QtaUsata1 = R.Qta1
                                            End If
                                            If R.QtaUsata1 < R.Qta1 Then
                                                R.Eliminata1 = False
                                                jv2("Q1") = R.QtaUsata1
                                                Riga("dsc") = JsonConvert.SerializeObject(JObj)
                                            Else
                                                R.Eliminata1 = True
                                            End If
                                        ElseIf D.Sospeso.LivelloQta = 2 Then
                                            R.QtaUsata2 = Riga(R.Documento.Sospeso.CampoQtaTabella)
                                            If R.QtaUsata2 > R.Qta2 Then
                                                R.QtaUsata2 = R.Qta2
                                            End If
                                            If R.QtaUsata2 < R.Qta2 Then
                                                R.Eliminata2 = False
                                                jv2("Q2") = R.QtaUsata2
                                                Riga("dsc") = JsonConvert.SerializeObject(JObj)
                                            Else
                                                R.Eliminata2 = True
                                            End If
                                        End If
                                        ' The lower grid is rebuilt when the changed source row
                                        ' belongs to the shown document, so its used and usable
                                        ' columns reflect the edit.
                                        If Not IsNothing(DocumentoAttuale) AndAlso R.Documento.GGUID = DocumentoAttuale.GGUID Then
                                            Call CaricaDocumento(DocumentoAttuale, Errore)
                                        End If
                                        AggiungiRigaUsata(D, Riga, R)
                                        Exit For
                                    End If
                                Next
                            Next
                        Next
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Called when a target row is deleted. Each source row listed in its JSON gets the row's
    ''' quantity back: QtaUsata1 10 minus a quantity of 4 leaves 6 and reopens the row; a result at
    ''' or below 0 becomes 0. The shown document is then reloaded.
    ''' </summary>
    Public Sub ControlloRigaEliminata(Dettaglio As IDettaglio, Tabella As CTabella, Riga As DataRow)
        Dim JObj As JObject = JsonConvert.DeserializeObject(Of JObject)(Riga("dsc"))
        If Not IsNothing(JObj) Then
            Dim JArr As JArray = JObj("GU")
            If Not IsNothing(JArr) Then
                For Each jv2 As JObject In JArr
                    For Each D As CSospeso.DatDocumento In ElencoDocumenti
                        For Each R As CSospeso.DatRiga In D.Righe
                            If jv2("G").ToString = R.GGUID Then
                                If D.Sospeso.LivelloQta = 1 Then
                                    R.QtaUsata1 -= Riga(R.Documento.Sospeso.CampoQtaTabella)
                                    If R.QtaUsata1 < R.Qta1 Then
                                        R.Eliminata1 = False
                                    End If
                                    If R.QtaUsata1 <= 0 Then
                                        R.QtaUsata1 = 0
                                    Else
                                        jv2("Q1") = R.QtaUsata1
                                        Riga("dsc") = JsonConvert.SerializeObject(JObj)
                                    End If
                                ElseIf D.Sospeso.LivelloQta = 2 Then
                                    R.QtaUsata2 -= Riga(R.Documento.Sospeso.CampoQtaTabella)
                                    If R.QtaUsata2 < R.Qta2 Then
                                        R.Eliminata2 = False
                                    End If
                                    If R.QtaUsata2 <= 0 Then
                                        R.QtaUsata2 = 0
                                    Else
                                        jv2("Q2") = R.QtaUsata2
                                        Riga("dsc") = JsonConvert.SerializeObject(JObj)
                                    End If
                                End If
                                ' A source row with no used quantity left at either level loses
                                ' its first RigheUsate entry for that document.
                                If R.QtaUsata1 = 0 And R.QtaUsata2 = 0 Then
                                    For Each RU In RigheUsate
                                        If RU.Documento.Equals(D) And RU.RigaDocumento.GGUID = R.GGUID Then
                                            RigheUsate.Remove(RU)
                                            Exit For
                                        End If
                                    Next
                                End If
                                AggiungiRigaUsata(D, Riga, R)
                            End If
                        Next
                    Next
                Next
                If Not IsNothing(DocumentoAttuale) Then
                    Call CaricaDocumento(DocumentoAttuale, Errore)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Assigning Dettaglio to itself reruns the setter, which clears Sospesi and RigheUsate and
    ''' reads the configuration again; an exception there returns False with E099.
    ''' </summary>
    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dettaglio = _Dettaglio
        Catch ex As Exception
            errore.CodiceErrore = "E099"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Holds the link field of the last configuration entry accepted by the Dettaglio setter.
    ''' </summary>
    Public CPCOL As String = ""
    Private _Dettaglio As IDettaglio = Nothing
    Private DocumentoAttuale As CSospeso.DatDocumento = Nothing

    Public Sospesi As New List(Of CSospeso)
    ''' <summary>
    ''' Field names that make ValoreCambiato search again; filled only by the Dettaglio setter.
    ''' </summary>
    Private CampiCollegamento As New List(Of String)
    ''' <summary>
    ''' Lowercase "table|quantity field" keys checked by ModificatoValoreTabella.
    ''' </summary>
    Private CampiQTA As New List(Of String)
    ''' <summary>
    ''' Every document found by ValoreCambiato across all entries; ModificatoValoreTabella and
    ''' ControlloRigaEliminata search its rows by gguid.
    ''' </summary>
    Public ElencoDocumenti As New List(Of CSospeso.DatDocumento)
    Private MatriceSospesi As JArray

    ''' <summary>
    ''' Setting the detail reads its "DIS" parameter array and builds one CSospeso per accepted
    ''' entry. An entry is accepted only when TAAR is one of the detail's added tables and TAAR,
    ''' TACONF and TARE are all known tables. When nothing is accepted, or anything throws, the
    ''' control is replaced by the error label.
    ''' </summary>
    Public Property Dettaglio As IDettaglio
        Get
            Return _Dettaglio
        End Get
        Set(value As IDettaglio)
            _Dettaglio = value
            Sospesi.Clear()
            RigheUsate.Clear()
            Try

                MatriceSospesi = _Dettaglio.TabellaDB.Parametri("DIS")

                For Each JObj As JObject In MatriceSospesi
                    'TAAR|TQTRE|TQTAR|TACONF|CPCONF|TARE|CPCOL"

                    If _Dettaglio.TabelleAggiuntive.ContainsKey(JObj("TAAR")) And
                        NT.Sistema.ListaTabelle.Contains(JObj("TAAR")) And
                        NT.Sistema.ListaTabelle.Contains(JObj("TACONF").ToString) And
                        NT.Sistema.ListaTabelle.Contains(JObj("TARE").ToString) Then
                        Dim TabDB As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, JObj("TACONF").ToString)
                        If Not IsNothing(TabDB) Then
                            Dim Sospeso As New CSospeso
                            Sospeso.OggettoBase = JObj
                            ' Separate header and row tables use dsq1 (level 1); a single shared
                            ' table uses dsq2 (level 2).
                            If Not Sospeso.OggettoBase("TACONF").ToString = Sospeso.OggettoBase("TARE").ToString Then
                                Sospeso.LivelloQta = 1
                            Else
                                Sospeso.LivelloQta = 2
                            End If
                            Sospeso.Tabella = _Dettaglio.TabelleAggiuntive(JObj("TAAR"))
                            Sospeso.CampoQtaTabella = NT.NPAR(JObj("TQTAR").ToString)
                            Sospeso.CampoQtaPartenza = NT.NPAR(JObj("TQTRE").ToString)
                            Sospeso.CampoDescrizione = NT.NPAR(JObj("CDESC").ToString)
                            Sospeso.CPCOL = NT.NPAR(JObj("CPCOL").ToString)
                            CPCOL = Sospeso.CPCOL
                            ' The archive index is looked up only when both TARC and ARC are set;
                            ' with no matching row it stays -1.
                            If Not JObj("TARC").ToString = "" And Not JObj("ARC").ToString = "" Then
                                Dim TB As DataTable = NT.Sistema.Tabella("SELECT arcindex FROM so_archives WHERE archivename='" & NT.CONVAP(JObj("ARC").ToString) & "' AND tablename='" & NT.CONVAP(JObj("TARC").ToString) & "'")
                                If TB.Rows.Count > 0 Then
                                    Sospeso.IndiceArchivio = TB.Rows(0)("arcindex")
                                End If
                            End If
                            Sospeso.Etichetta = TabDB.EtichettaTabella
                            Dim dBdest As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, JObj("TARE").ToString)
                            ' Only FROM fields that exist in the TARE table become Campi, so
                            ' mapping entries naming unknown fields are ignored for display and
                            ' copying into Valori.
                            Dim monitor As JArray = JObj("ABBI")
                            For Each JO2 As JObject In monitor
                                If dBdest.ListaCampi.Contains(NT.NPAR(JO2("FROM").ToString)) Then
                                    Sospeso.Campi.Add(dBdest.Campi(NT.NPAR(JO2("FROM").ToString)))
                                End If
                            Next
                            Sospesi.Add(Sospeso)
                            CampiCollegamento.Add(Sospeso.CPCOL)
                            CampiQTA.Add(LCase(Sospeso.Tabella.NomeTabella & "|" & Sospeso.CampoQtaTabella))
                        End If
                    End If
                Next
                If Sospesi.Count = 0 Then

                    BloccaDocumenti()

                End If
            Catch ex As Exception
                VisualizzaErrore(ex.Message)
                BloccaDocumenti()

            End Try
        End Set
    End Property

    Private BloccaCaricamento As Boolean = False
    ''' <summary>
    ''' The upper-grid row of the current document, painted pink by VistaGriglia_RowCellStyle.
    ''' </summary>
    Private RigaAttuale As DataRow = Nothing
    ''' <summary>
    ''' Links between target rows and source rows, kept by AggiungiRigaUsata and pruned by
    ''' ControlloRigaEliminata.
    ''' </summary>
    Public RigheUsate As New List(Of CRigaUsata)
    ''' <summary>
    ''' Offers a popup with two ways to include the selected lower-grid rows, one at a time or
    ''' merged into one; both route to PremoBottonePOP through the Tag value. Nothing opens when the
    ''' lower grid is unbound or empty.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        Try
            FM.ResettaPopMenu()

            Dim DocsR As DataTable = Griglia2.DataSource
            If IsNothing(DocsR) Then
                VisualizzaErrore(NT.TR("SELECTDINCLUDE")) ' "Selezionare voci da includere")
                Exit Sub
            End If
            If DocsR.Rows.Count = 0 Then
                VisualizzaErrore(NT.TR("NOROWSINCLUDE")) '"Nessuna riga presente da includere")
                Exit Sub
            End If


            AddHandler FM.AggiungiVocePopMenu(NT.TR("ROWSSELECT"), {"RIGHESELEZIONATE"}, My.Resources.Resources.horizontal_line32, True).ItemClick, AddressOf PremoBottonePOP 'Righe Selezionate
            AddHandler FM.AggiungiVocePopMenu(NT.TR("POLINGONEROW"), {"ACCORPARIGHE"}, My.Resources.Resources.filter32, True).ItemClick, AddressOf PremoBottonePOP 'accorpa righe
            If FM.BottoniMenuPop.Count > 0 Then
                FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                Dim P As Point = SimpleButton1.PointToScreen(New Point(0, SimpleButton1.Height + 5))
                FM.PM.ShowPopup(P)
            End If
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The first Tag element selects the action: ACCORPARIGHE merges the selection into one target
    ''' row, RIGHESELEZIONATE includes each row separately. Each then recalculates every added
    ''' table, the detail and the Ripartitori once.
    ''' </summary>
    Public Sub PremoBottonePOP(sender As Object, e As ItemClickEventArgs)
        Try
            Dim s As Object = e.Item.Tag(0)

            If s = "ACCORPARIGHE" Then

                ' Selected handles are turned into DataRows before anything changes, because
                ' handles shift when grid rows are removed.
                Dim Rowsindexes() As Integer = VistaGriglia2.GetSelectedRows

                Dim Lista As New List(Of DataRow)
                For Each rowindex As Integer In Rowsindexes
                    Lista.Add(VistaGriglia2.GetDataRow(rowindex))
                Next

                If Not AggiungiUnicaVoceADocumento(Lista, DocumentoAttuale, Errore) Then
                    VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If

                Dettaglio.BLOCCAMODATT = True
                Dim LT As New List(Of String)(Dettaglio.TabelleAggiuntive.Keys)
                For Each CHIAVE In LT
                    Dettaglio.TabelleAggiuntive(CHIAVE).ForzaRicalcoloEspressioni(Errore)
                Next
                If Not CE.CalcolaEspressioniDettaglio(Dettaglio, Errore) Then
                    VisualizzaErrore(Errore.MessaggioErrore)
                End If


                For Each Ripartitore In Dettaglio.Ripartitori
                    If Not Ripartitore.ValoreCambiato(Dettaglio.ElencoCampi(Ripartitore.CampoData), Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If
                Next

                Dettaglio.BLOCCAMODATT = False
            ElseIf s = "RIGHESELEZIONATE" Then

                Application.UseWaitCursor = True

                Dim Rowsindexes() As Integer = VistaGriglia2.GetSelectedRows

                Dim Lista As New List(Of DataRow)
                For Each rowindex As Integer In Rowsindexes
                    Lista.Add(VistaGriglia2.GetDataRow(rowindex))
                Next

                For Each Riga In Lista
                    ' Rows are added without recalculation; the single recalculation pass below
                    ' covers them all.
                    If IsNothing(Me.AggiungiRigaADocumento(Riga, Errore, False)) And Errore.CodiceErrore <> "E000" Then
                        VisualizzaErrore(Errore.MessaggioErrore)
                        Application.UseWaitCursor = False
                        Exit Sub
                    End If
                Next

                Dettaglio.BLOCCAMODATT = True

                Dim LT As New List(Of String)(Dettaglio.TabelleAggiuntive.Keys)
                For Each CHIAVE In LT
                    Dettaglio.TabelleAggiuntive(CHIAVE).ForzaRicalcoloEspressioni(Errore)
                Next

                If Not CE.CalcolaEspressioniDettaglio(Dettaglio, Errore) Then
                    VisualizzaErrore(Errore.MessaggioErrore)
                End If

                For Each Ripartitore In Dettaglio.Ripartitori
                    If Not Ripartitore.ValoreCambiato(Dettaglio.ElencoCampi(Ripartitore.CampoData), Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Application.UseWaitCursor = False
                        Exit Sub
                    End If
                Next

                Dettaglio.BLOCCAMODATT = False

                VistaGriglia2.BeginDataUpdate()

                ' Every selected row leaves the lower grid here, whatever quantity remains, since
                ' AggiungiRigaADocumento did not remove any of them with CalcolaEspressioni False.
                For Each Riga In Lista
                    Riga.Table.Rows.Remove(Riga)
                Next

                VistaGriglia2.EndDataUpdate()

                Application.UseWaitCursor = False
            End If
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Selects all lower-grid rows, for use with the include or strike buttons.
    ''' </summary>
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        If IsNothing(Griglia2.DataSource) Then
            VisualizzaErrore(NT.TR("SELECTDINCLUDE")) '"Selezionare voci da includere")
            Exit Sub
        End If
        VistaGriglia2.SelectAll()
    End Sub

    ''' <summary>
    ''' Includes every row of each checked document in the target table, adding a fresh title row
    ''' first and a blank row after each document, then recalculates the detail and Ripartitori
    ''' once; it stops at the first load or include error.
    ''' </summary>
    Private Sub SimpleButton5_Click(sender As Object, e As EventArgs) Handles SimpleButton5.Click
        ' Closing and posting the editors commits a pending checkbox change before the c values
        ' are read.
        VistaGriglia.CloseEditor()
        VistaGriglia.PostEditor()
        VistaGriglia2.CloseEditor()
        VistaGriglia2.PostEditor()

        Dim Sveglia As Boolean = False

        'carico la lista di ciò che è selezionato qui?
        Dim DocSel As New List(Of CSospeso.DatDocumento)

        Dim DM As DataTable = Griglia.DataSource

        For Each Rbase As DataRow In DM.Rows
            If Not Rbase.RowState = DataRowState.Deleted Then

                If Rbase("c") = True Then
                    DocSel.Add(Rbase("oggetto"))
                    ' When the shown document is among those included, the lower grid is unbound
                    ' at the end because its rows have been used.
                    If Not IsNothing(DocumentoAttuale) AndAlso CType(Rbase("oggetto"), CSospeso.DatDocumento).GGUID = DocumentoAttuale.GGUID Then Sveglia = True
                End If

            End If
        Next

        If DocSel.Count = 0 Then
            VisualizzaErrore(NT.TR("NOTHINGDOCINCLUDE")) ' "Non c'è nulla da includere")
            Exit Sub
        End If


        'Interrompo la creazione di eventi..
        'calcolo Espressioni Dettaglio

        'poi faccio i cambio valore sto ripartitore

        For Each DO2 In DocSel
            ' Each document becomes the current one in turn because AggiungiRigaADocumento works
            ' on DocumentoAttuale.
            DocumentoAttuale = DO2
            DocumentoAttuale.RigaDescrittiva = Nothing
            If CaricaDocumento(DO2, Errore) Then
                If VistaGriglia2.RowCount > 0 Then
                    VistaGriglia2.SelectAll()
                    Dim Rowsindexes() As Integer = VistaGriglia2.GetSelectedRows

                    Dim Lista As New List(Of DataRow)
                    For Each rowindex As Integer In Rowsindexes
                        Lista.Add(VistaGriglia2.GetDataRow(rowindex))
                    Next

                    For Each riga As DataRow In Lista
                        If IsNothing(Me.AggiungiRigaADocumento(riga, Errore, False)) And Errore.CodiceErrore <> "E000" Then
                            VisualizzaErrore(Errore.MessaggioErrore)
                            Exit Sub
                        End If
                    Next
                    DocumentoAttuale.Sospeso.Tabella.AggiungiRiga(False)
                End If

            Else
                VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
        Next

        If Sveglia Then
            Griglia2.DataSource = Nothing
        End If

        DocumentoAttuale = Nothing

        Dettaglio.BLOCCAMODATT = True
        If Not CE.CalcolaEspressioniDettaglio(Dettaglio, Errore) Then
            VisualizzaErrore(Errore.MessaggioErrore)
        End If

        For Each Ripartitore In Dettaglio.Ripartitori
            If Not Ripartitore.ValoreCambiato(Dettaglio.ElencoCampi(Ripartitore.CampoData), Errore) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
        Next

        Dettaglio.BLOCCAMODATT = False

    End Sub

    ''' <summary>
    ''' Errors go to the detail when one is set and to FM otherwise.
    ''' </summary>
    Private Sub VisualizzaErrore(Messaggio As String)
        If IsNothing(Dettaglio) Then
            FM.VisualizzaErrore(Messaggio)
        Else
            Dettaglio.VisualizzaErrore(Messaggio)
        End If
    End Sub

    ''' <summary>
    ''' Writes the checkbox state to the focused row immediately, so SimpleButton5 reads it without
    ''' waiting for the editor to close.
    ''' </summary>
    Private Sub RepositoryItemCheckEdit1_CheckedChanged(sender As Object, e As EventArgs) Handles RepositoryItemCheckEdit1.CheckedChanged
        VistaGriglia.SetFocusedRowCellValue("c", CType(sender, DevExpress.XtraEditors.CheckEdit).Checked)
    End Sub

    ''' <summary>
    ''' Strikes the selected lower-grid rows: each leaves the document and the grid, and its dsq1
    ''' and dsq2 are set in the database to used plus usable, marking it fully used. The document is
    ''' queued in DB.DocumentiInSospesoDaControllare, and the loop stops at the first failed UPDATE.
    ''' </summary>
    Private Sub SimpleButton3_Click(sender As Object, e As EventArgs) Handles SimpleButton3.Click
        'depenno le righe che sono selezionate dalla griglia...
        If IsNothing(DocumentoAttuale) Then
            VisualizzaErrore("Selezionare documento da depennare!")
            Exit Sub
        End If

        Dim Rowsindexes() As Integer = VistaGriglia2.GetSelectedRows
        Dim Righe As New List(Of DataRow)
        For Each rowindex As Integer In Rowsindexes
            Righe.Add(VistaGriglia2.GetDataRow(rowindex))
        Next
        VistaGriglia2.BeginDataUpdate()

        Dim DocR2 As DataTable = Griglia2.DataSource

        For Each riga As DataRow In Righe
            For Each R As CSospeso.DatRiga In DocumentoAttuale.Righe
                If R.GGUID = riga("gguid") Then
                    DocumentoAttuale.Righe.Remove(R)
                    Exit For
                End If
            Next
            ' Used 4 plus usable 6 writes 10; a total of 0 writes 1, which AggiungiRiga treats as
            ' closed for rows with a zero starting quantity.
            Dim Qta As Single = riga("xxqtausataxx") + riga("xxqtausabilexx")

            If Qta = 0 Then Qta = 1

            Dim SQL As String = "UPDATE " & DocumentoAttuale.NomeTabella & " SET tid=" & NT.NTID & ","
            SQL = SQL & "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
            ' Commas are replaced with dots so decimals written under a comma-separator culture
            ' stay valid in SQL, for example 2,5 becomes 2.5.
            SQL = SQL & "dsq1=" & Replace(Qta.ToString, ",", ".") & ",dsq2=" & Replace(Qta.ToString, ",", ".") & " WHERE gguid='" & NT.CONVAP(CStr(riga("gguid"))) & "'"

            If Not NT.Sistema.EseguiSQL(SQL, Errore, "255", False) Then
                VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If

            If Not DB.DocumentiInSospesoDaControllare.ContainsKey(DocumentoAttuale.GGUID) Then
                DB.DocumentiInSospesoDaControllare.Add(DocumentoAttuale.GGUID, {DocumentoAttuale.Tabella, DocumentoAttuale.GGUID, DocumentoAttuale.NomeTabella, DocumentoAttuale.Sospeso.IndiceArchivio, DocumentoAttuale.Sospeso.LivelloQta})
            End If

            DocR2.Rows.Remove(riga)

        Next

        VistaGriglia2.EndDataUpdate()
    End Sub

    ''' <summary>
    ''' After confirmation, strikes the whole current document by writing dsq1 = 1 and dsq2 = 2 to
    ''' its header. Both are above 0, so the level-1 header query in ValoreCambiato no longer
    ''' selects it; the focused upper-grid row is then removed and the lower grid cleared.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        Try

            If IsNothing(DocumentoAttuale) Then
                VisualizzaErrore("Selezionare documento da depennare!")
                Exit Sub
            Else
                If NT.CBOX("Depennare documento " & DocumentoAttuale.Etichetta & "?", FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                    Return
                End If

                If Not NT.Sistema.EseguiSQL("UPDATE " & DocumentoAttuale.Tabella & " SET dsq1=1,dsq2=2 WHERE gguid='" & NT.CONVAP(DocumentoAttuale.GGUID) & "'", Errore, "256", False) Then
                    VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                Else
                    VistaGriglia.BeginDataUpdate()

                    CType(Griglia.DataSource, DataTable).Rows.Remove(VistaGriglia.GetDataRow(VistaGriglia.FocusedRowHandle))

                    VistaGriglia.EndDataUpdate()

                    Griglia2.DataSource = Nothing
                    VistaGriglia2.Columns.Clear()
                    DocumentoAttuale = Nothing
                End If

            End If
        Catch ex As Exception
            VisualizzaErrore(ex.Message)
        End Try
    End Sub
End Class
