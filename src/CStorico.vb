' Lists the history of a record open in an attached detail: rows from other tables that link to
' it, or the parent rows of those links. Inizializza must run once before use. It builds a
' read-only grid whose column field names match the DataTable that Cerca returns, and adds a
' custom search button. Pressing that button checks the record, calls Cerca, binds the result and
' reports through Dettaglio, which must be assigned first. Double-clicking a row opens that row's
' record in a modal detail form.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraBars.Docking2010
Imports Newtonsoft.Json.Linq
Class CStorico

    ''' <summary>
    ''' Dettaglio a cui questa coda è agganciata che gestisce questo controllo
    ''' </summary>
    ''' <remarks></remarks>
    Private _Dettaglio As IDettaglio = Nothing

    Public Sub New()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Adds columns to the grid, so calling it more than once would add duplicate columns.
    ''' </summary>
    Public Sub Inizializza()
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False

        ' Hides the standard add, delete and reorder buttons so the grid only shows search
        ' results.
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = False
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Elimina) = False
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Su) = False
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Giu) = False
        CTabella1.VisualizzaBottoniSettaggi = False
        'aggiungo i bottoni Custom
        CTabella1.AggiungiBottone("Cerca", "CERCA", My.Resources.refresh16)

        CTabella1.Editabile = False
        CTabella1.Sfondo = NT.ColoreSfondoFinestre

        ' Bound to "tidc", the DateTime column Cerca fills from each row's tid; its width is fixed
        ' at 150.
        Dim AA As New GridColumn With {
            .Caption = NT.TR("DATE"),
            .FieldName = "tidc", ' fieldname molto importante per poi recuperare l'archivio dell'elemento
            .VisibleIndex = 0
        }
        AA.OptionsColumn.AllowEdit = False
        AA.OptionsColumn.FixedWidth = True
        AA.Width = 150
        CTabella1.VistaGriglia.Columns.Add(AA)
        ' The "tabella", "titolo" and "archivio" columns bind to the matching Cerca columns;
        ' "gguidd", "sotto", "CC" and "nometabella" stay in the data without a visible column.
        AA = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tabella", NT.TR("TABLE"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, False)
        AA.OptionsColumn.FixedWidth = True
        AA = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "titolo", NT.TR("DESCRIPTION"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, False)
        AA = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "archivio", NT.TR("ARC"), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, False)
        AA.OptionsColumn.FixedWidth = True
    End Sub


    Property Dettaglio As IDettaglio
        Get
            Return _Dettaglio
        End Get
        Set(value As IDettaglio)
            _Dettaglio = value
        End Set
    End Property

    Private Sub CTabella1_EventoBottonePremuto(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, Verbo As String) Handles CTabella1.EventoBottonePremuto
        Select Case Verbo
            Case "CERCA"

                ' An empty GGUID means the card has not been saved yet, so it has no links to
                ' search for.
                If Dettaglio.GGUID = "" Then
                    Dettaglio.VisualizzaErrore(NT.TR("IMPSEARCHNEWCARD"))
                    Exit Sub
                End If

                ' Cerca returns Nothing only when an exception occurred, and leaves the message in
                ' Errore.
                Dim Storico = Cerca(Errore)
                If IsNothing(Storico) Then
                    Dettaglio.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If
                ' The result is bound before the row count is checked, so an empty search also
                ' clears the previous results from the grid.
                CTabella1.TabellaDati = Storico
                If Storico.Rows.Count = 0 Then
                    Dettaglio.VisualizzaWarning(NT.TR("NOFINDCARD"))
                    Exit Sub
                Else
                    Dettaglio.VisualizzaConferma(NT.TR("FINDCARD"))
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Rows linking directly to the record get CC 0 and sotto False. A linking row that names a
    ''' parent (gguidp and tap set) is not listed itself; the parent's rows are listed instead, with
    ''' CC 2 and sotto True.
    ''' </summary>
    Function Cerca(ByRef errore As CPocketSell.CErrore) As DataTable
        ' Reset first so the caller never sees an error left from an earlier call.
        errore.Reset()
        Try
            Dim ret As DataTable = New DataTable()
            Dim Col As DataColumn
            Col = New DataColumn()
            Col.ColumnName = "tidc"
            Col.DataType = System.Type.GetType("System.DateTime")
            ret.Columns.Add(Col)
            Col = New DataColumn()
            Col.ColumnName = "gguidd"
            Col.DataType = System.Type.GetType("System.String")
            ret.Columns.Add(Col)
            Col = New DataColumn()
            Col.ColumnName = "tabella"
            Col.DataType = System.Type.GetType("System.String")
            ret.Columns.Add(Col)
            Col = New DataColumn()
            Col.ColumnName = "titolo"
            Col.DataType = System.Type.GetType("System.String")
            ret.Columns.Add(Col)
            Col = New DataColumn()
            Col.ColumnName = "sotto"
            Col.DataType = System.Type.GetType("System.Boolean")
            ret.Columns.Add(Col)
            Col = New DataColumn()
            Col.ColumnName = "archivio"
            Col.DataType = System.Type.GetType("System.Boolean")
            ret.Columns.Add(Col)
            Col = New DataColumn()
            Col.ColumnName = "CC"
            Col.DataType = System.Type.GetType("System.Int32")
            ret.Columns.Add(Col)
            Col = New DataColumn()
            Col.ColumnName = "nometabella"
            Col.DataType = System.Type.GetType("System.String")
            ret.Columns.Add(Col)

            ' Keyed by table name; each value is {table name, link field or parent gguid, title
            ' mask, table label}, or "**" in slot 0 when the table is not viewable.
            Dim NomiTabelle As New Dictionary(Of String, Object())

            'trovo tutte le tabelle con cui possono essere link
            Dim TC As DataTable = NT.Sistema.Tabella("SELECT * FROM so_fields WHERE fieldtype=20")
            For Each RR As DataRow In TC.Rows
                Dim pars = NT.ConvertiInDizionario(RR("param"))
                ' Only fields whose "ntab" parameter equals the detail's table name count. A table
                ' with several such fields keeps just the first, so only that field is searched.
                If Not IsNothing(pars) AndAlso pars.ContainsKey("ntab") Then
                    If pars("ntab").ToString = _Dettaglio.NomeTabella Then
                        If Not NomiTabelle.ContainsKey(RR("tablename")) Then
                            NomiTabelle.Add(RR("tablename"), {RR("tablename"), RR("fieldname"), "", ""})
                        End If
                    End If
                End If
            Next

            ' The keys are copied because the loop below adds parent tables to NomiTabelle, and
            ' adding to a dictionary while enumerating its Keys would throw. Parent tables added
            ' later are therefore never searched as link sources.
            Dim sorted = New List(Of String)(NomiTabelle.Keys)
            For Each k In sorted
                Dim pp = NomiTabelle(k)
                Dim CDB = DB.CreaCTabellaDB(NT.Sistema, pp(0))
                ' The title mask defaults to the table label and is replaced by the translated
                ' list_layout title when one exists. Slot 3 always holds the plain label for the
                ' "tabella" column.
                pp(2) = CDB.EtichettaTabella
                If CDB.Parametri.ContainsKey("list_layout") Then
                    Dim jo As JObject = CDB.Parametri("list_layout")
                    pp(2) = NT.TRD(jo("title").ToString)
                End If
                pp(3) = CDB.EtichettaTabella

                ' Tables that NT.NPER reports as not viewable are marked "**" and skipped below.
                If Not NT.NPER(CDB.Visualizzabile) Then pp(0) = "**"

            Next

            Dim Preferiti As New List(Of Object())
            'tablename,fieldname,titol,ethictetta,CC

            For Each k In sorted
                Dim pp = NomiTabelle(k)
                If pp(0) <> "**" Then
                    ' Selects rows whose gguid_<field> equals the record's GGUID, with arc below
                    ' 9000 and eli 0, ordered by TID. Quotes in the GGUID are doubled; the table
                    ' and field names come from so_fields.
                    Dim DDT As DataTable = NT.Sistema.Tabella("SELECT * FROM " & pp(0) & " WHERE gguid_" & pp(1) & "='" & Replace(_Dettaglio.GGUID, "'", "''") & "' AND arc < 9000 AND eli=0 ORDER BY TID")
                    For Each Rr As DataRow In DDT.Rows
                        If Rr("gguidp") <> "" And Rr("tap") <> "" Then
                            'aggiungo la tabella padre
                            If Not NomiTabelle.ContainsKey(Rr("tap")) Then
                                Dim NV() As Object = {"", "", "", ""}
                                NV(0) = Rr("tap")
                                NV(1) = Rr("gguidp")
                                Dim RC = DB.CreaCTabellaDB(NT.Sistema, Rr("tap"))
                                NV(2) = RC.EtichettaTabella
                                If RC.Parametri.ContainsKey("list_layout") Then
                                    Dim jo As JObject = RC.Parametri("list_layout")
                                    NV(2) = NT.TRD(jo("title").ToString)
                                End If
                                NV(3) = RC.EtichettaTabella

                                If Not NT.NPER(RC.Visualizzabile) Then NV(0) = "**"

                                NomiTabelle.Add(Rr("tap"), NV)
                            End If
                            Dim pp2 = NomiTabelle(Rr("tap"))
                            ' Parent rows are not de-duplicated, so a parent appears once for each
                            ' linking row that points to it.
                            If pp2(0) <> "**" Then
                                Dim RD As DataTable = NT.Sistema.Tabella("SELECT * FROM " & Rr("tap") & " WHERE gguid='" & Replace(Rr("gguidp").ToString, "'", "''") & "' AND arc < 9000 AND eli=0 ORDER BY TID")
                                For Each RRD As DataRow In RD.Rows
                                    Dim NRR As DataRow = ret.NewRow
                                    NRR("tidc") = NT.NumToTid(RRD("tid"), False)
                                    NRR("gguidd") = RRD("gguid")
                                    NRR("nometabella") = pp2(0)
                                    NRR("tabella") = pp2(3)
                                    NRR("titolo") = CreaTitolo(RRD, pp2(2))
                                    NRR("sotto") = True
                                    ' Any nonzero arc (the query keeps only values below 9000)
                                    ' shows as archived.
                                    If RRD("arc") <> 0 Then NRR("archivio") = True Else NRR("archivio") = False
                                    NRR("CC") = 2
                                    ret.Rows.Add(NRR)
                                Next
                            End If
                        Else
                            Dim NRR As DataRow = ret.NewRow
                            NRR("gguidd") = Rr("gguid")
                            NRR("tidc") = NT.NumToTid(Rr("tid"), False)
                            NRR("tabella") = pp(3)
                            NRR("nometabella") = pp(0)
                            NRR("titolo") = CreaTitolo(Rr, pp(2))
                            NRR("sotto") = False
                            NRR("CC") = 0
                            If Rr("arc") <> 0 Then NRR("archivio") = True Else NRR("archivio") = False
                            ret.Rows.Add(NRR)
                        End If
                    Next
                End If
            Next

            Return ret
        Catch ex As Exception
            errore.CodiceErrore = "E322"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Each placeholder that NT.EstraiListaCondizioni finds is replaced by the value of the column
    ''' it names, or by "-" when that value is DBNull. For example, a mask with one token naming a
    ''' present column and one naming an absent column fills the first and keeps the second
    ''' verbatim.
    ''' </summary>
    Function CreaTitolo(Riga As DataRow, Maschera As String) As String
        Dim ret = Maschera
        Dim TT = NT.EstraiListaCondizioni(Maschera)
        For Each t In TT
            Dim NomeCampo = NT.NPAR(t)
            If Riga.Table.Columns.Contains(NomeCampo) Then
                If IsDBNull(Riga(NomeCampo)) Then
                    ret = Replace(ret, t, "-")
                Else
                    ret = Replace(ret, t, Riga(NomeCampo))
                End If
            End If
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Opens the row's table named in "nometabella" on the record in "gguidd". Dispose is called
    ''' because a form shown with ShowDialog is not disposed when it closes.
    ''' </summary>
    Private Sub CTabella1_DoppioClickRiga(Sender As CTabella, Riga As DataRow) Handles CTabella1.DoppioClickRiga
        Dim TDB = DB.CreaCTabellaDB(NT.Sistema, Riga("nometabella"))
        Dim CDet = New CDettaglioMobile()

        Dim FA = New FDettaglioA(TDB.NomeTabella)
        FA.Controls.Add(CDet)
        CDet.Aggancio = DockStyle.Fill
        CDet.FORMD = FA
        CDet.TabellaDB = TDB
        CDet.GGUID = Riga("gguidd")
        FA.ShowDialog()
        FA.Dispose()
    End Sub
End Class
