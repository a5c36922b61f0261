' A dialog for editing the list of SQL data sources of a print sheet: each grid row holds a table
' name, a query, a copy flag and the row's formatting rules as JSON text in tformattazione. The
' constructor defines the DataTable and its grid columns, and the StringheSQL setter fills that
' table from a list of dictionaries. The Aggiungi and Elimina buttons add and remove rows, and the
' hyperlink cell opens a rule dialog whose result is written back to tformattazione. The OK button
' turns every row back into dictionaries and hands them to Editor.StringheSQL. Editor must be set
' before a row is deleted or OK is pressed, because both paths call it.
Imports DevExpress.XtraBars.Docking2010
Imports DevExpress.XtraEditors
Imports Newtonsoft.Json
Friend Class FSQLStampa

    ''' <summary> Riferimento all'editor del foglio stampa</summary>
    Public Editor As IEditorStampa = Nothing

    ''' <summary>
    ''' Holds the last list given to the StringheSQL setter and starts empty. The OK button never
    ''' updates it: the result goes to Editor.StringheSQL instead.
    ''' </summary>
    Private _StringheSQL As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))

    ''' <summary>
    ''' Builds the grid's schema first and assigns TabellaDati only after all columns exist, so rows
    ''' later added by the setter or by Aggiungi find every field they write.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Su) = True
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Giu) = True
        CTabella1.VisualizzaBottoneTabella = False


        'Bottoni
        CTabella1(CTabella.TipoBottone.Aggiungi) = True
        CTabella1(CTabella.TipoBottone.Elimina) = True


        ' id and copy are Int32 and the other four columns are String; tformattazione gets no grid
        ' column, so its JSON stays hidden and can be changed only through the rules dialog.
        Dim TDati As New DataTable

        'Tabella 
        Dim colonna As New DataColumn
        colonna.ColumnName = "tablename"
        colonna.DataType = Type.GetType("System.String")
        TDati.Columns.Add(colonna)

        'Stringa SQL
        colonna = New DataColumn()
        colonna.ColumnName = "stringasql"
        colonna.DataType = Type.GetType("System.String")
        TDati.Columns.Add(colonna)


        'Id
        colonna = New DataColumn()
        colonna.ColumnName = "id"
        colonna.DataType = Type.GetType("System.Int32")
        TDati.Columns.Add(colonna)

        'Copy
        colonna = New DataColumn()
        colonna.ColumnName = "copy"
        colonna.DataType = Type.GetType("System.Int32")
        TDati.Columns.Add(colonna)

        'Collegamento impostazioni formattazione
        colonna = New DataColumn()
        colonna.ColumnName = "timposta"
        colonna.DataType = Type.GetType("System.String")
        TDati.Columns.Add(colonna)

        'Definizione formattazioni
        colonna = New DataColumn()
        colonna.ColumnName = "tformattazione"
        colonna.DataType = Type.GetType("System.String")
        TDati.Columns.Add(colonna)

        Dim tid = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.NumeroIntero, "id", "Id SQL", 70, NT.ColoreTestoColonna, NT.ColoreDisattivatoCampo), True, Errore, False)
        tid.OptionsColumn.FixedWidth = True

        Dim tc As DevExpress.XtraGrid.Columns.GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.ElencoTabelle, "tablename", NT.TR("TABLENAME"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, False)
        tc.OptionsColumn.FixedWidth = True
        tc.Width = 100
        DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "stringasql", NT.TR(""), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, False)


        ' copy is shown as a check column, but the table stores it as Int32; Aggiungi writes 1 for
        ' a new row.
        Dim t2 = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "copy", NT.TR("COPYDATA"), 70, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, False)
        t2.OptionsColumn.FixedWidth = True
        Dim col As DevExpress.XtraGrid.Columns.GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "timposta", NT.TR("FORMATRULES"), 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, False)
        col.OptionsColumn.FixedWidth = True

        ' The timposta cells only display the text written by the setter or by Aggiungi; clicking
        ' one runs PremutoImpostazione on the focused row.
        Dim rp As New Repository.RepositoryItemHyperLinkEdit
        AddHandler rp.Click, AddressOf PremutoImpostazione
        CTabella1.VistaGriglia.GridControl.RepositoryItems.Add(rp)

        col.ColumnEdit = rp

        CTabella1.TabellaDati = TDati

        'Gestione lingua
        SimpleButton4.Text = NT.TR("OK")
        Me.Text = NT.TR("")


    End Sub


    ''' <summary>
    ''' The Verbo string selects the action; any verb other than AGGIUNGI and ELIMINA does nothing.
    ''' </summary>
    Private Sub CTabella1_EventoBottonePremuto(sender As Object, e As ButtonEventArgs, Verbo As String) Handles CTabella1.EventoBottonePremuto
        Select Case Verbo
            Case "AGGIUNGI"
                Dim selezione As New FSceltaSuTabella()
                selezione.Text = NT.TR("SELECTTABLE")
                selezione.Width = 300
                selezione.CTabella1.VisualizzaBottoni = False
                selezione.SelezioneSingola = True

                ' TL is a one-column list of table names for the picker dialog, filled from
                ' so_tables in ind order.
                Dim TL As New DataTable
                'Tabella 
                Dim colonna As New DataColumn
                colonna.ColumnName = "tablename"
                colonna.DataType = Type.GetType("System.String")
                TL.Columns.Add(colonna)
                'Carica colonne di base
                DB.CreaColonneBase(TL)

                DB.AggiungiColonnaGriglia(NT.Sistema, selezione.CTabella1.VistaGriglia, selezione.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tablename", NT.TR("TABLE"), 150, NT.ColoreTestoColonna, NT.ColoreDisattivatoCampo), False, Errore, False)

                Dim TTabelle As New DataTable
                If Not DebugMode Then
                    ' Outside DebugMode, the LIKE pattern uses [_] so the underscore is matched
                    ' literally, which hides tables whose names begin with so_.
                    TTabelle = NT.Sistema.Tabella("SELECT * FROM so_tables" & " WHERE tablename NOT LIKE 'so[_]%' AND eli=0  ORDER BY ind")
                Else
                    TTabelle = NT.Sistema.Tabella("SELECT * FROM so_tables" & " WHERE tablename AND eli=0  ORDER BY ind")
                End If

                Dim Ind As Integer = 1
                For Each RT As DataRow In TTabelle.Rows
                    Dim Riga As DataRow = TL.NewRow
                    Riga("ind") = Ind
                    Ind += 1
                    Riga("tablename") = RT("tablename")
                    Riga("NN") = False
                    Riga("CC") = 0 '0=Nuovo 1=Cancellato
                    TL.Rows.Add(Riga)
                    Ind += 1
                Next

                selezione.CTabella1.TabellaDati = TL

                selezione.ShowDialog()
                ' Closing the picker with X, or confirming with an empty name, leaves the grid
                ' unchanged.
                If selezione.ChiusoConX Then Exit Sub

                Dim TabellaSelezionata As String = CStr(selezione.RigaSelezionata("tablename"))
                If TabellaSelezionata = "" Then Exit Sub

                ' A name is accepted only if it is also in NT.Sistema.ListaTabelle; otherwise an
                ' error is shown and no row is added.
                If NT.Sistema.ListaTabelle.Contains(TabellaSelezionata) = False Then
                    FM.VisualizzaErrore(NT.TR("TABINSNOEXIST"))
                    Exit Sub
                End If

                'Calcolo indice

                Dim t As DataTable = CTabella1.TabellaDati
                Ind = 0
                ' Scans for the largest id so the new row gets max plus one. For example, ids 1, 3
                ' and 2 give 4, and an empty grid gives 1. Deleted ids are not reused unless they
                ' were the highest.
                For Each t1 As DataRow In t.Rows
                    If Ind < t1("id") Then
                        Ind = CInt(t1("id"))
                    End If
                Next
                'Aggiungi riga
                Ind += 1

                ' The Begin/EndDataUpdate pair keeps the grid from redrawing while the row is
                ' built.
                CTabella1.VistaGriglia.BeginDataUpdate()

                Dim Rigar As DataRow
                Rigar = t.NewRow
                Rigar("id") = Ind
                Rigar("copy") = 1
                Rigar("tablename") = TabellaSelezionata
                ' The default query reads every row of the chosen table where eli=0, ordered by
                ' ind, and can then be edited in the stringasql cell.
                Rigar("stringasql") = "SELECT * FROM " & TabellaSelezionata & " WHERE eli=0 ORDER by ind"
                Rigar("CC") = 0 '0=Nuovo 1=Cancellato
                Rigar("timposta") = NT.TR("IMPOST")
                ' "[]" is an empty JSON array, so later deserialization into a JArray gives an
                ' empty rule list instead of failing.
                Rigar("tformattazione") = "[]"

                t.Rows.Add(Rigar)
                CTabella1.VistaGriglia.EndDataUpdate()

            Case "ELIMINA"
                'Elimina riga
                CTabella1.VistaGriglia.CloseEditor()
                CTabella1.VistaGriglia.PostEditor()

                Dim RRT As DataRow
                RRT = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
                If Not IsNothing(RRT) Then
                    Dim TAB As String = CStr(RRT("tablename"))
                    'Verifica campi associati alla tabella
                    Dim LCampi = Editor.TrovaCampi(TAB, Errore)
                    If IsNothing(LCampi) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub

                    End If

                    'Se ce ne sono richiedi conferma
                    If LCampi.Count > 0 Then
                        ' When linked fields exist, the row is removed only after the user
                        ' confirms and EliminaCampi succeeds, so a failed field deletion leaves
                        ' the row in place.
                        If NT.CBOX(NT.TR(""), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.Si Then
                            'Elimina campi della tabella
                            If Not Editor.EliminaCampi(TAB, Errore) Then
                                FM.VisualizzaErrore(Errore.MessaggioErrore)
                                Exit Sub
                            End If
                            CTabella1.VistaGriglia.BeginDataUpdate()
                            CTabella1.TabellaDati.Rows.Remove(RRT)
                            CTabella1.VistaGriglia.EndDataUpdate()
                        Else 'Se non viene confermata l'eliminazione esci
                            Exit Sub
                        End If
                    Else 'Se non ce ne sono elimina e basta
                        CTabella1.VistaGriglia.BeginDataUpdate()
                        CTabella1.TabellaDati.Rows.Remove(RRT)
                        CTabella1.VistaGriglia.EndDataUpdate()
                    End If

                End If
        End Select
    End Sub

    ''' <summary> Ottiene o imposta la lista di stringhe SQL</summary>
    Public Property StringheSQL As List(Of Dictionary(Of String, Object))
        Get
            Return _StringheSQL
        End Get
        Set(value As List(Of Dictionary(Of String, Object)))
            ' Rows are appended to the existing table. ind is renumbered from 1 in list order,
            ' while id keeps the stored value. Each dictionary must contain id, copy, tablename
            ' and stringasql, and formatter is optional.
            _StringheSQL = value
            Dim t As DataTable = CTabella1.TabellaDati
            Dim ind As Integer = 1
            For Each riga In _StringheSQL
                Dim r As DataRow = t.NewRow
                r("id") = riga("id")
                r("ind") = ind
                ind += 1
                r("copy") = riga("copy")
                r("tablename") = riga("tablename").ToString()
                r("stringasql") = riga("stringasql").ToString
                r("CC") = 0 '0=Nuovo 1=Cancellato
                r("timposta") = NT.TR("IMPOST")
                If riga.ContainsKey("formatter") Then
                    ' formatter is stored back as JSON text; when it is missing, "[]" is stored so
                    ' that both readers of tformattazione still get an array.
                    r("tformattazione") = JsonConvert.SerializeObject(riga("formatter"))
                Else
                    r("tformattazione") = "[]"
                End If

                t.Rows.Add(r)
            Next

        End Set
    End Property

    ''' <summary>
    ''' Commits the cell being edited, then rebuilds the list in grid-table order with the same keys
    ''' the setter reads, so a list passes through the dialog unchanged in shape.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        'Mi posiziono su quello attuale
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()

        Dim T As DataTable = CTabella1.TabellaDati
        Dim nl As New List(Of Dictionary(Of String, Object))
        For Each r As DataRow In T.Rows
            Dim nr As New Dictionary(Of String, Object)
            nr.Add("id", r("id"))
            nr.Add("copy", r("copy"))
            nr.Add("tablename", r("tablename"))
            nr.Add("stringasql", r("stringasql"))
            ' Each row's rules come back as a JArray, and the key formatter is added to every
            ' dictionary, even when the array is empty.
            Dim jar As Newtonsoft.Json.Linq.JArray = JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JArray)(CStr(r("tformattazione")))
            nr.Add("formatter", jar)
            nl.Add(nr)
        Next
        Editor.StringheSQL = nl
        ' The dialog closes only after the list has been handed to Editor.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Any exception raised while reading or writing the rules is caught below and its message is
    ''' passed to FM.VisualizzaErrore, leaving tformattazione unchanged.
    ''' </summary>
    Private Sub PremutoImpostazione(sender As Object, e As EventArgs)
        Try
            Dim r As DataRow = CTabella1.RigaAttualeTabella
            If IsNothing(r) Then Exit Sub


            Dim f As New FRegoleFormattazioneStampa
            f.NomeTabella = CStr(r("tablename"))
            ' The dialog receives the row's current rules so it can show them for editing.
            f.Valori = JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JArray)(CStr(r("tformattazione")))
            f.ShowDialog()
            ' If RegoleCorrette is false, the edits made in the dialog are discarded and the row
            ' keeps its previous JSON.
            If Not f.RegoleCorrette Then Exit Sub 'Tabella di appoggio inutilizzata nel caso fossero state fatte delle modifiche


            'Salva dettagli sulla riga attuale
            Dim tt As Newtonsoft.Json.Linq.JArray = New Newtonsoft.Json.Linq.JArray
            ' Every row of the dialog's table becomes one JSON object with the keys col1, col2,
            ' reg, val1, val2, style, color and dim.
            Dim t As DataTable = f.CTabella1.TabellaDati

            For Each rt As DataRow In t.Rows
                Dim reg As Newtonsoft.Json.Linq.JObject = New Newtonsoft.Json.Linq.JObject()
                reg.Add("col1", CStr(rt("colonna1")))
                reg.Add("col2", CStr(rt("colonna2")))
                Dim reg2 As Integer = 0
                ' The displayed rule text is matched against the value of NT.TR for each key and
                ' stored as a code from 0 to 9. For example, the text returned for BETWEEN becomes
                ' 7, and text that matches no case stays 0.
                Select Case rt("regola")
                    Case NT.TR("NOTHINGB")
                        reg2 = 0
                    Case NT.TR("EQUAL")
                        reg2 = 1
                    Case NT.TR("NOTEQUAL")
                        reg2 = 2
                    Case NT.TR("MIN")
                        reg2 = 3
                    Case NT.TR("MINEQUAL")
                        reg2 = 4
                    Case NT.TR("MAX")
                        reg2 = 5
                    Case NT.TR("MAXEQUAL")
                        reg2 = 6
                    Case NT.TR("BETWEEN")
                        reg2 = 7
                    Case NT.TR("NOTBETWEEN")
                        reg2 = 8
                    Case NT.TR("CONTAIN")
                        reg2 = 9

                End Select
                reg.Add("reg", reg2)
                reg.Add("val1", CStr(rt("valore1")))
                reg.Add("val2", CStr(rt("valore2")))
                Dim reg3 As Integer = 0
                ' Style text maps to 0 for normal, 1 for bold and 2 for italic; any other text
                ' stays 0.
                Select Case rt("stile")
                    Case NT.TR("FONTNORMAL")
                        reg3 = 0
                    Case NT.TR("FONTBOLD")
                        reg3 = 1
                    Case NT.TR("FONTITALIC")
                        reg3 = 2
                End Select
                reg.Add("style", reg3)
                ' CInt throws on a null or non-numeric cell; that exception is caught below, and
                ' the row is then left unchanged.
                reg.Add("color", CInt(rt("colore1")))
                reg.Add("dim", CInt(rt("dimensione")))

                tt.Add(reg)
            Next
            ' The whole JSON array replaces the previous rules of the focused row, and the OK
            ' button later parses it back into a JArray.
            r("tformattazione") = JsonConvert.SerializeObject(tt)

        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try

    End Sub

End Class
