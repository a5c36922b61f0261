' Handles cell colouring, mouse clicks and cell edits for a grid user control, and spreads each
' edited value to scripts, subtables, triggers and expressions. An edit enters through
' VistaGriglia_CellValueChanged, which hands the field and row to CambioValoriRiga. That method
' runs the table's scripts, updates dependent local subtables, evaluates triggers, recalculates
' expressions and raises CambioValoriTabella. RowCellStyle colours rows from either the CC column
' or ListaColoriRiga, which the TabellaDB setter loads from a global list.
' BloccaRicalcoloSottoTabelle is shared state that stops subtable reselection from nesting.
Option Explicit On
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Views.Grid
Imports Newtonsoft.Json.Linq
Imports DevExpress.Utils

Partial Friend Class CTabella
    Inherits System.Windows.Forms.UserControl
    Implements IControlloCampo

    ''' <summary>
    ''' Colours are applied in layers: the base colour comes from CC or the colour list, then
    ''' selection or hot-track colours overwrite it, and finally StileRiga lets handlers override
    ''' everything. Any exception is swallowed, so a failing cell keeps default styling.
    ''' </summary>
    Private Sub VistaGriglia_RowCellStyle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles VistaGriglia.RowCellStyle
        Try

            If Me.VistaGriglia.IsFilterRow(e.RowHandle) Then
                ' The filter row only gets the filter colour and skips row colouring, but it still
                ' reaches StileRiga.
                e.Appearance.BackColor = MMain.NT.ColoreFiltro
            Else
                'Evidenzio le righe
                '--------------------------------------------------------------------------------------------------------------------------
                ' Deve controllare che non sia una colonna formattata perchè delegato al formattatore
                '--------------------------------------------------------------------------------------------------------------------------
                If ColonneFormattate.Contains(e.Column.FieldName) Then
                    ' This leaves the whole handler, so formatted columns also never raise
                    ' StileRiga.
                    Exit Sub
                End If

                ' GetDataRow gives Nothing for handles without a backing DataRow, such as group
                ' rows, so those rows get no row or selection colouring.
                Dim DR As DataRow = Me.VistaGriglia.GetDataRow(e.RowHandle)
                If Not (IsNothing(DR)) Then
                    'controllo se ha lista colori esterna
                    If IsNothing(ListaColoriRiga) Then
                        'standard control
                        If DR.Table.Columns.Contains("CC") Then
                            ' The inner Try stops a bad CC value from skipping the selection
                            ' colouring below. Only values 1 to 5 change the colour; for example
                            ' CC = 4 gives Yellow, and any other value keeps the default.
                            Try
                                If Not IsDBNull(DR("CC")) Then
                                    If DR("CC") = 1 Then
                                        e.Appearance.BackColor = Color.MistyRose
                                    End If
                                    If DR("CC") = 2 Then
                                        e.Appearance.BackColor = Color.Azure
                                    End If
                                    If DR("CC") = 3 Then
                                        e.Appearance.BackColor = Color.LightPink
                                    End If
                                    If DR("CC") = 4 Then
                                        e.Appearance.BackColor = Color.Yellow
                                    End If
                                    If DR("CC") = 5 Then
                                        e.Appearance.BackColor = Color.LightGreen
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        End If

                    Else
                        'uso i colori della lista
                        If Not IsDBNull(DR(NomeCampoColoriRiga)) AndAlso ListaColoriRiga.ContainsKey(DR(NomeCampoColoriRiga)) Then
                            ' When a colour list is loaded it replaces CC entirely: the cell value
                            ' of NomeCampoColoriRiga is looked up, and values missing from the
                            ' list keep the default colour.
                            e.Appearance.BackColor = ListaColoriRiga(DR(NomeCampoColoriRiga))
                        End If

                    End If

                    'dettaglio riga selezionata
                    If Not _DisattivaSelezione Then
                        ' In hot-track mode only the row under the mouse is highlighted, and the
                        ' grid selection is ignored. Both branches overwrite the base colour set
                        ' above.
                        If _EvidenziaSelezione Then
                            If e.RowHandle = HotTrackRow Then
                                e.Appearance.BackColor = MMain.NT.ColoreFocusSfondoRiga
                                e.Appearance.ForeColor = MMain.NT.ColoreFocusTestoRiga
                            End If
                        Else
                            If Me.VistaGriglia.IsRowSelected(e.RowHandle) Then
                                ' The "ind" column keeps its own colours even when its row is
                                ' selected.
                                If e.Column.FieldName = "ind" Then
                                    e.Appearance.BackColor = MMain.NT.ColoreColonnaIND
                                    e.Appearance.ForeColor = MMain.NT.ColoreTestoColonnaIND
                                Else
                                    e.Appearance.BackColor = MMain.NT.ColoreSelezioneSfondoRiga
                                    e.Appearance.ForeColor = MMain.NT.ColoreSelezioneTestoRiga
                                End If
                            End If
                        End If
                    End If


                End If
            End If

            ' Raised after all built-in colouring, so a handler's settings win.
            RaiseEvent StileRiga(Me, e)

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' A click on a data cell raises ClickRiga for the left button and ClickDestroRiga for any
    ''' other button. ColonnaAttuale is set only for clicks on the column header panel and cleared
    ''' otherwise.
    ''' </summary>
    Private Sub VistaGriglia_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles VistaGriglia.MouseDown
        Dim info As GridHitInfo = CType(sender, GridView).CalcHitInfo(New Point(e.X, e.Y))
        If info.InRowCell Then
            Dim Dr As DataRow = Me.VistaGriglia.GetDataRow(info.RowHandle)
            If Not (IsNothing(Dr)) Then
                If e.Button = MouseButtons.Left Then
                    RaiseEvent ClickRiga(Me, Dr, e)
                Else
                    RaiseEvent ClickDestroRiga(Me, Dr, e)
                End If
            Else
                ' A cell without a data row returns here, so ColonnaAttuale is not updated for
                ' that click.
                Exit Sub
            End If
        End If

        'cerco se è uscito dalla colonna attuale via click 
        If info.InColumnPanel Then
            Me.ColonnaAttuale = info.Column
        Else
            Me.ColonnaAttuale = Nothing
        End If
        info = Nothing

    End Sub


    ''' <summary>
    ''' Steps run in a fixed order: mark the row, run scripts, refresh subtable conditions, reselect
    ''' the subtable row, run triggers, recalculate expressions, then notify. Rec records whether
    ''' expressions were recalculated. Only then are the notifications for expression columns
    ''' repeated. Script errors are shown, but processing goes on.
    ''' </summary>
    Public Sub CambioValoriRiga(ByVal Campo As CDati.CCampoControllo, ByVal Riga As DataRow, Optional CalcolaEspressioni As Boolean = True)
        If Not (IsNothing(Campo)) Then
            'setto la riga di appartenenza
            Riga("NN") = True
            Dim Rec As Boolean
            'Script
            'controllo se la tabella ha un evento
            Dim Res As Object
            If MMain.NT.Sistema.IndiceScript.ContainsKey(_NomeTabella & "-" & CPocketSell.TipoScript.ValoreCambiatoRigaTabella) Then
                Res = MMain.NT.Sistema.IndiceScript(_NomeTabella & "-" & CPocketSell.TipoScript.ValoreCambiatoRigaTabella).Execute(MMain.FM,
                                                                                  MMain.NT,
                                                                                  MMain.DB,
                                                                                  Me,
                                                                                  Riga,
                                                                                  MMain.Errore)
                ' A failing script only shows its error message; the rest of the change still
                ' runs.
                If Res = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If
            End If
            'Script LUA
            If MMain.NT.Sistema.IndiceScriptLUA.ContainsKey(_NomeTabella & "-" & CPocketSell.TipoScript.ValoreCambiatoRigaTabella) Then
                ' Every LUA script registered for this table and event gets its globals pointed at
                ' this table, row and field before it runs. One failure does not stop the other
                ' scripts.
                For Each Script In MMain.NT.Sistema.IndiceScriptLUA(_NomeTabella & "-" & CPocketSell.TipoScript.ValoreCambiatoRigaTabella)
                    DirectCast(Script.Script.Globals("tableview"), CLUA.TableView).Tabella = Me
                    DirectCast(Script.Script.Globals("datarow"), CLUA.DataRow).Riga = Riga
                    DirectCast(Script.Script.Globals("datafield"), CLUA.DataField).Campo = Campo
                    If Not MMain.LUA.Esegui(Script, MMain.Errore, True) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    End If
                Next
            End If

            'segnalo se ci sono sottotabelle che usano questo campo 
            Dim LSottoTabA As New List(Of String)(SottoTabelleLocali.Keys)

            For Each NomeSottoTab In LSottoTabA
                'modifico le sottotabelle locali
                Dim Sottotabella As CBOXSottoTabella = SottoTabelleLocali(NomeSottoTab)
                ' Subtable conditions are keyed by "[Field]". The new value is stored as an
                ' SQL-ready literal, and the cached matches are cleared so they are rebuilt from
                ' it.
                If Sottotabella.Condizioni.ContainsKey("[" & Campo.NomeCampo & "]") Then
                    Sottotabella.Condizioni("[" & Campo.NomeCampo & "]") = MMain.DB.PreparaCampoXSQL(Campo.TipoCampo, MMain.NT.Sistema.TipoDB, Riga(Campo.NomeCampo))
                    'resetto l'elenco degli abbinamenti rimasti (ricalcolerà dopo)
                    Sottotabella.ResetAbbinamenti()

                End If
            Next

            'Controllo se la variazione è una SOTTOTABELLA
            If Campo.TipoCampo = CDati.TipoCampo.SottoTabella And BloccaRicalcoloSottoTabelle = False Then
                For Each NomeSottoTab In LSottoTabA
                    Dim ST As CBOXSottoTabella = CType(SottoTabelleLocali(NomeSottoTab), CBOXSottoTabella)
                    If ST.Campo.NomeCampo = Campo.NomeCampo Then
                        'cerco l'indice dell'elemento VISUALE corrispondente
                        'giro la sottotablle ST per cercare la riga
                        ST.VistaGriglia.ApplyFindFilter(CStr(Riga(Campo.NomeCampo)))
                        ' Only a single visible match is treated as the row to select; zero or
                        ' several matches leave the subtable alone, and the loop moves on.
                        If ST.VistaGriglia.RowCount = 1 Then
                            ST.TabellaPadre = Me
                            ST.RigaAttuale = Riga
                            BloccaRicalcoloSottoTabelle = True
                            ' The field's ABBI parameter, a JSON array, is passed with the matched
                            ' row to SelezionataRiga.
                            ST.SelezionataRiga(ST.VistaGriglia.GetDataRow(0), CType(Campo.Parametri("ABBI"), JArray), ST.Griglia.DataSource, False, True)
                            BloccaRicalcoloSottoTabelle = False
                            ' The first subtable that selects a row ends the search.
                            Exit For
                        End If
                    End If
                Next
            End If

            'Controllo se ci sono trigger custom
            Rec = False
            If TriggerLettura.Count > 0 Then
                Dim Gestiti As New List(Of String)
                Dim Errati As New List(Of String)
                For Each esp As JObject In TriggerLettura
                    ' A trigger runs when its key or condition text names the field as [Field] or
                    ' {Field}; for example, a change to Qta matches the key "[Qta]*2". Gestiti and
                    ' Errati are shared by every trigger in this call.
                    If esp("key").ToString.Contains("[" & Campo.NomeCampo & "]") Or esp("key").ToString.Contains("{" & Campo.NomeCampo & "}") Or esp("cond").ToString.Contains("[" & Campo.NomeCampo & "]") Or esp("cond").ToString.Contains("{" & Campo.NomeCampo & "}") Then
                        If Not (MMain.CE.CalcolaTriggerTabella(esp, Me, Riga, Me.Dettaglio, Gestiti, Errati, MMain.Errore)) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        End If
                    End If
                Next
            End If

            'Controllo se la chiave compare tra le modificabili
            If ChiaviModificatori.Contains(Campo.NomeCampo) And Rec = False Then
                If Not (MMain.CE.CalcolaEspressioniTabella(Me, Riga, MMain.Errore)) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Else
                    Rec = True
                End If
            End If


            'Verifica se alcune chiavi presenti cambiano il valore di variabili nell'espressione
            If CalcolaEspressioni = True AndAlso _ChiaviEspressioni.Count > 0 Then
                If _ChiaviEspressioni.ContainsKey("[" & Campo.NomeCampo & "]") Or _ChiaviEspressioni.ContainsKey("{" & Campo.NomeCampo & "}") Then
                    'le chiavi sono contenute nell'espressione 
                    If Not (MMain.CE.CalcolaEspressioniTabella(Me, Riga, MMain.Errore)) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Else
                        Rec = True
                    End If
                End If
            End If

            'avvenuto la modifica
            RaiseEvent CambioValoriTabella(Me, Campo, Riga, CalcolaEspressioni)

            'Controllo se ci sono espressioni e se è arrivato un CambioValori lo rilancio
            If CalcolaEspressioni = True And Rec = True Then
                ' Each expression key names its target column in brackets; for example "[Totale]"
                ' loses its first and last characters and becomes "Totale". Expressions without a
                ' matching grid column are skipped.
                For Each esp As JObject In Espressioni
                    'ESPRESSIONI
                    Dim NomeCampoRiga As String = Mid(esp("key").ToString, 2, Len(esp("key").ToString) - 2)
                    'trovo la colonna  
                    Dim ColNorm As GridColumn = Me.VistaGriglia.Columns(NomeCampoRiga)
                    If Not (IsNothing(ColNorm)) Then
                        ' The column Tag is passed as the changed field, so listeners see each
                        ' recalculated column as a change of its own.
                        RaiseEvent CambioValoriTabella(Me, ColNorm.Tag, Riga, CalcolaEspressioni)
                    End If
                Next
            End If

        End If
    End Sub

    Private Sub VistaGriglia_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles VistaGriglia.CellValueChanged
        Try
            'Riga attuale
            Dim RowCorrente As DataRow = Me.VistaGriglia.GetDataRow(e.RowHandle)
            If Not (IsNothing(RowCorrente)) Then

                ' Any edit on a data row marks the control as modified, even if the later steps
                ' fail.
                _MODATT = True

                ' The field comes from the changed column's Tag. A Tag that is not a
                ' CCampoControllo throws, and the Catch swallows it.
                Dim Campo As CDati.CCampoControllo = DirectCast(e.Column.Tag, CDati.CCampoControllo)
                If IsNothing(Campo) Then Exit Sub
                ' For a geographic position field, the companion columns are cleared so stale
                ' coordinates do not survive the edit; for example, field Sede resets dat_Sede to
                ' "" and lat_Sede and lng_Sede to 0. Those columns must exist, or the Catch ends
                ' the handler before CambioValoriRiga runs.
                If Campo.TipoCampo = CDati.TipoCampo.PosizioneGeografica Then
                    RowCorrente("dat_" & Campo.NomeCampo) = ""
                    RowCorrente("lat_" & Campo.NomeCampo) = 0
                    RowCorrente("lng_" & Campo.NomeCampo) = 0
                End If

                ' Expressions are always recalculated for edits made in the grid.
                CambioValoriRiga(DirectCast(e.Column.Tag, CDati.CCampoControllo), RowCorrente, True)

            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Tabella TableDB di Appoggio;
    ''' permette l'aggancio della descrizione della tabella 
    ''' </summary>
    Public Property TabellaDB As CDati.CTabellaDB
        Get
            Return _TabellaDB
        End Get
        Set(value As CDati.CTabellaDB)
            ' Assigning Nothing is ignored, and the previous table and colour settings are kept.
            If Not IsNothing(value) Then
                _TabellaDB = value
                'imposto gli oggetti da visualizzare in automatico
                If _TabellaDB.Parametri.ContainsKey("reminder") Then
                    ' Reminder support is turned on only when the reminder parameter's A value
                    ' equals 1. The button is shown and its template is taken from the same
                    ' parameter.
                    If _TabellaDB.Parametri("reminder")("A") = 1 Then
                        Me.VisualizzaBottone(TipoBottone.Promemoria) = True
                        TemplatePromemoria = _TabellaDB.Parametri("reminder")("template")
                    End If
                End If

                'gestisce i parametri per la sole righe di tabella
                'se contiene valori nel parametro colonna colori riga lo carica
                ListaColoriRiga = Nothing
                ' Both values are reset first, so a table without a usable colour list falls back
                ' to CC colouring in RowCellStyle.
                NomeCampoColoriRiga = ""
                If _TabellaDB.CampoListaColoriRiga <> "" Then
                    'carico la globallist 
                    If _TabellaDB.Campi.ContainsKey(_TabellaDB.CampoListaColoriRiga) Then
                        Dim ColoreCampo As CDati.CCampo = _TabellaDB.Campi(_TabellaDB.CampoListaColoriRiga)
                        If ColoreCampo.Parametri.ContainsKey("glist") Then
                            ' The global list is read from the colour field's glist parameter.
                            ' Each entry gives a value under "v" and a colour under "c". If the
                            ' list comes back as Nothing, ListaColoriRiga stays Nothing.
                            Dim ESCOLONIE As List(Of Dictionary(Of String, Object)) = MMain.DB.RecuperaElenco(ColoreCampo.Parametri("glist"), MMain.NT.Sistema, MMain.Errore)
                            If Not (IsNothing(ESCOLONIE)) Then
                                ListaColoriRiga = New Dictionary(Of String, Color)
                                GGUIDListaColori = ColoreCampo.Parametri("glist")
                                NomeCampoColoriRiga = _TabellaDB.CampoListaColoriRiga

                                For Each EL As Dictionary(Of String, Object) In ESCOLONIE
                                    ' When a value appears twice, the first entry's colour is kept
                                    ' and later duplicates are ignored.
                                    If Not (ListaColoriRiga.ContainsKey(EL("v"))) Then
                                        ListaColoriRiga.Add(EL("v"), MMain.NT.COLORE(EL("c")))
                                    End If
                                Next

                            End If

                        End If
                    End If


                End If

            End If
        End Set
    End Property

End Class
