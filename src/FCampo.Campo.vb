' Loads a field definition into two vertical property grids so it can be edited. Fixed rows take
' the table name, type, labels, width, font, colours, permissions and flags. Rows in
' ParametriCampo are matched by their Tag and filled from the field's Parametri dictionary. JSON
' arrays for button actions, document states and sub-table mappings become lists of dictionaries
' kept in form fields, next to TipoCampoAttuale, placeholder and CampoCriptato, for the rest of
' the form to use. The setter reads ParametriCampo and Elenchi, so they must already hold the rows
' and lists for the field before Campo is assigned.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraVerticalGrid

Imports Newtonsoft.Json.Linq
Imports Formatting = Newtonsoft.Json.Formatting


Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Repository

Partial Friend Class FCampo
    Inherits DevExpress.XtraEditors.XtraForm


    ''' <summary> Il campo impostato </summary>
    Public Property Campo As CDati.CCampo
        Get
            ' Returns only the stored object; edits made in the grids are not read back here.
            Return _Campo
        End Get
        Set(ByVal value As CDati.CCampo)
            ' Stored before any grid work, so the Catch block can still name the new field's table
            ' and field if loading fails.
            _Campo = value
            Try
                ' Both grids batch their row changes. The matching EndDataUpdate calls close them
                ' in reverse order in the Finally.
                VGridControl1.BeginDataUpdate()
                VGridControl2.BeginDataUpdate()

                'Modifico il NomeTabella
                row.Properties.Value = _Campo.NomeTabella
                ' The table name is shown for reference only and cannot be edited.
                row.Properties.ReadOnly = True

                ' placeholder falls back to an empty string when Stile has no "pho" entry.
                If _Campo.Stile.ContainsKey("pho") Then
                    placeholder = _Campo.Stile("pho")
                Else
                    placeholder = ""
                End If

                'Carico i dati
                Dim ElencoCampi = MMain.DB.ElencoTipoCampi(True)
                Dim NomiCampi As New List(Of String)(ElencoCampi.Keys)
                ' If no entry matches, IdTipo stays -1 and NomeTipo stays empty, so the combo
                ' below only gets names whose group id is -1.
                Dim IdTipo As Integer = -1
                Dim NomeTipo As String = ""
                For Each Nome As String In NomiCampi
                    If ElencoCampi(Nome)(0) = Campo.TipoCampo Then
                        IdTipo = ElencoCampi(Nome)(1)
                        NomeTipo = Nome
                        ' Stops at the first match, so when two names share the same type the
                        ' earlier key in the dictionary wins.
                        Exit For
                    End If
                Next

                TipoCampoAttuale = Campo.TipoCampo

                ' The combo offers only the names in the same group as the current type. For
                ' example, if three names share group 4, all three are listed.
                RepositoryItemComboBox2.Items.Clear()
                For Each Nome As String In NomiCampi
                    If ElencoCampi(Nome)(1) = IdTipo Then
                        RepositoryItemComboBox2.Items.Add(Nome)
                    End If
                Next

                row1.Properties.Value = NomeTipo

                'Se c'é solo un elemento disabilito il combobox
                If RepositoryItemComboBox2.Items.Count = 1 Then
                    ' With one item there is nothing to switch to, so the type row is locked.
                    row1.Properties.ReadOnly = True
                End If

                'Carico il resto
                row2.Properties.Value = Campo.NomeCampo
                ' A field that already has a name keeps it read-only; an empty name (a new field)
                ' stays editable.
                If Campo.NomeCampo <> "" Then
                    row2.Properties.ReadOnly = True
                End If

                row3.Properties.Value = Campo.EtichettaCampo
                row4.Properties.Value = Campo.EtichettaCampo2

                'Esecuzione
                If Campo.Eli = 0 Then
                    ' row17 is checked and visible only when Eli is non-zero; otherwise it is
                    ' unchecked and hidden.
                    row17.Properties.Value = False
                    row17.Visible = False
                Else
                    row17.Properties.Value = True
                    row17.Visible = True
                End If

                ' These are four separate tests, so a Larghezza outside the four listed values
                ' leaves row5 with whatever value it already had.
                If Campo.Larghezza = CDati.CCampo.TipLarghezza.Totale Then row5.Properties.Value = MMain.NT.TR("FULL")
                If Campo.Larghezza = CDati.CCampo.TipLarghezza.Mezzo Then row5.Properties.Value = MMain.NT.TR("HALF")
                If Campo.Larghezza = CDati.CCampo.TipLarghezza.Quarto Then row5.Properties.Value = MMain.NT.TR("AQUARTER")
                If Campo.Larghezza = CDati.CCampo.TipLarghezza.Ottavo Then row5.Properties.Value = MMain.NT.TR("ONEEIGHTH")

                ' Only style values 0, 1 and 2 map to a translated font label; any other value
                ' leaves row6 unchanged.
                If Campo.Stile("TF") = 0 Then row6.Properties.Value = MMain.NT.TR("FONTNORMAL")
                If Campo.Stile("TF") = 1 Then row6.Properties.Value = MMain.NT.TR("FONTBOLD")
                If Campo.Stile("TF") = 2 Then row6.Properties.Value = MMain.NT.TR("FONTITALIC")

                'Colori
                If Campo.Stile.ContainsKey("CDT") Then
                    ' Each colour row is set only when its key exists in Stile, so a missing key
                    ' leaves the row's earlier value in place.
                    row7.Properties.Value = MMain.NT.COLORE(Campo.Stile("CDT"))
                End If

                If Campo.Stile.ContainsKey("CDS") Then
                    row8.Properties.Value = MMain.NT.COLORE(Campo.Stile("CDS"))
                End If

                If Campo.Stile.ContainsKey("CCT") Then
                    row9.Properties.Value = MMain.NT.COLORE(Campo.Stile("CCT"))
                End If

                If Campo.Stile.ContainsKey("CCS") Then
                    row10.Properties.Value = MMain.NT.COLORE(Campo.Stile("CCS"))
                End If

                If Campo.Stile.ContainsKey("CTE") Then
                    row18.Properties.Value = MMain.NT.COLORE(Campo.Stile("CTE"))
                End If

                'Permessi
                row11.Properties.Value = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Campo.Visualizzabile)
                row12.Properties.Value = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Campo.Editabile)
                row13.Properties.Value = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Campo.Eliminabile)

                row14.Properties.Value = Campo.VisualizzaColonna
                row15.Properties.Value = Campo.Obbligatorio
                row16.Properties.Value = Campo.diBase

                If Campo.Stile.ContainsKey("H") Then
                    ' The stored height is converted with CInt, so a non-numeric value raises an
                    ' error and ends up in the Catch.
                    row19.Properties.Value = CInt(Campo.Stile("H"))
                End If


                ' Cleared first, so a field without "processai" shows empty. A value of 1 shows
                ' YES, 2 shows NO, and anything else shows empty.
                row20.Properties.Value = ""
                If Campo.Parametri.ContainsKey("processai") Then
                    If CInt(Campo.Parametri("processai")) = 1 Then
                        row20.Properties.Value = MMain.NT.TR("YES")
                    ElseIf CInt(Campo.Parametri("processai")) = 2 Then
                        row20.Properties.Value = MMain.NT.TR("NO")
                    Else
                        row20.Properties.Value = ""
                    End If
                End If

                ' Fills the rows specific to each type; types not listed here only get the common
                ' rows handled after the Select.
                Select Case Campo.TipoCampo
                    Case CDati.TipoCampo.Pulsante
                        For Each p As DevExpress.XtraVerticalGrid.Rows.EditorRow In ParametriCampo
                            If p.Tag = "immagine" AndAlso Campo.Parametri.ContainsKey("IMAGE") Then
                                ' The IMAGE parameter is a key into TipiIconeMenu, and element 0
                                ' of the entry found is what the row displays.
                                p.Properties.Value = MMain.DB.TipiIconeMenu(Campo.Parametri("IMAGE"))(0)
                            End If
                        Next

                        ' A new list on every load, so actions from a previously loaded field
                        ' never carry over.
                        AzioniPulsante = New List(Of Object)
                        If Campo.Parametri.ContainsKey("actions") Then
                            ' A JArray is turned into dictionaries with an Integer "type" and
                            ' String "desc" and "param"; any other value is assigned as it is.
                            If TypeOf (Campo.Parametri("actions")) Is JArray Then
                                For Each ActionObject As JObject In Campo.Parametri("actions")
                                    Dim riga As New Dictionary(Of String, Object)

                                    riga.Add("type", CInt(ActionObject.Item("type")))
                                    riga.Add("desc", CStr(ActionObject.Item("desc")))
                                    riga.Add("param", CStr(ActionObject.Item("param")))

                                    AzioniPulsante.Add(riga)

                                Next
                            Else
                                AzioniPulsante = Campo.Parametri("actions")
                            End If
                        End If

                    Case CDati.TipoCampo.StatoDocumento
                        ' Each state becomes a dictionary: statecolor and def become Integers
                        ' through ToObject, while "mov" and "con" are kept as the raw JSON tokens.
                        StatiDocumento = New List(Of Object)
                        If Campo.Parametri.ContainsKey("state") Then


                            If TypeOf (Campo.Parametri("state")) Is JArray Then
                                Dim Abbinazione As JArray = Campo.Parametri("state")
                                For Each row1 As JObject In Abbinazione
                                    Dim riga As New Dictionary(Of String, Object)

                                    riga.Add("statename", row1("statename").ToString)
                                    riga.Add("gguid", row1("gguid").ToString)
                                    riga.Add("statecolor", row1("statecolor").ToObject(Of Integer))
                                    riga.Add("def", row1("def").ToObject(Of Integer))
                                    riga.Add("mov", row1("mov"))
                                    riga.Add("con", row1("con"))
                                    StatiDocumento.Add(riga)

                                Next
                            Else
                                'Devo aver già trasormato
                                StatiDocumento = Campo.Parametri("state")
                            End If
                        End If
                    Case CDati.TipoCampo.Immagine
                        For Each p As DevExpress.XtraVerticalGrid.Rows.EditorRow In ParametriCampo
                            ' MAXW and MAXH are each converted with CInt, and only when present.
                            If p.Tag = "MAXW" AndAlso Campo.Parametri.ContainsKey("MAXW") Then
                                p.Properties.Value = CInt(Campo.Parametri("MAXW"))
                            End If

                            If p.Tag = "MAXH" AndAlso Campo.Parametri.ContainsKey("MAXH") Then
                                p.Properties.Value = CInt(Campo.Parametri("MAXH"))
                            End If

                        Next
                    Case CDati.TipoCampo.ContatoreGlobale
                        For Each p As DevExpress.XtraVerticalGrid.Rows.EditorRow In ParametriCampo
                            If p.Tag = "manuale" AndAlso Campo.Parametri.ContainsKey("man") Then
                                ' The "man" value goes through MMain.NT.CONVBO before it is shown
                                ' in the manual row.
                                p.Properties.Value = MMain.NT.CONVBO(Campo.Parametri("man"))
                            End If

                            If p.Tag = "campodata" AndAlso Campo.Parametri.ContainsKey("cmpdata") Then
                                p.Properties.Value = Campo.Parametri("cmpdata")
                            End If
                        Next

                    Case CDati.TipoCampo.SottoTabella
                        For Each p As DevExpress.XtraVerticalGrid.Rows.EditorRow In ParametriCampo
                            If p.Tag = "cond" AndAlso Campo.Parametri.ContainsKey("cond") Then
                                p.Properties.Value = Campo.Parametri("cond")
                            End If

                            If p.Tag = "tablename" AndAlso Campo.Parametri.ContainsKey("ntab") Then
                                p.Properties.Value = Campo.Parametri("ntab")
                            End If

                            If p.Tag = "txt" AndAlso Campo.Parametri.ContainsKey("txt") Then
                                p.Properties.Value = MMain.NT.CONVBO(Campo.Parametri("txt"))
                            End If
                        Next

                        ' Unlike actions and states, a non-array ABBI value is ignored here and
                        ' leaves Abbinamenti empty.
                        Abbinamenti = New List(Of Object)
                        If Campo.Parametri.ContainsKey("ABBI") Then
                            If TypeOf (Campo.Parametri("ABBI")) Is JArray Then
                                Dim Abbinazione As JArray = Campo.Parametri("ABBI")

                                For Each row1 As JObject In Abbinazione
                                    Dim riga As New Dictionary(Of String, String)

                                    riga.Add("TO", row1("TO").ToString)
                                    riga.Add("FROM", row1("FROM").ToString)
                                    Abbinamenti.Add(riga)

                                Next

                            End If
                        End If

                        ' ABBINEW entries carry the same TO and FROM strings as ABBI, plus an
                        ' Integer OBL.
                        AbbinamentiNuovo = New List(Of Object)
                        If Campo.Parametri.ContainsKey("ABBINEW") Then
                            If TypeOf (Campo.Parametri("ABBINEW")) Is JArray Then
                                Dim Abbinazione As JArray = Campo.Parametri("ABBINEW")

                                For Each row1 As JObject In Abbinazione
                                    Dim riga As New Dictionary(Of String, Object)

                                    riga.Add("TO", row1("TO").ToString)
                                    riga.Add("FROM", row1("FROM").ToString)
                                    riga.Add("OBL", CInt(row1("OBL")))
                                    AbbinamentiNuovo.Add(riga)

                                Next
                            End If
                        End If

                        ' Each subtab entry writes its cond and ntab into the rows tagged conds
                        ' and nomesottotabella, so the last entry's values remain. Its ABBI
                        ' mappings are appended to one shared list. For example, two entries with
                        ' 2 and 3 mappings give 5 items, and the rows show the second entry.
                        SottoAbbinamenti = New List(Of Object)
                        If Campo.Parametri.ContainsKey("subtab") Then
                            For Each row As JObject In Campo.Parametri("subtab")
                                For Each p As DevExpress.XtraVerticalGrid.Rows.EditorRow In ParametriCampo
                                    If p.Tag = "conds" Then
                                        p.Properties.Value = row("cond")
                                    End If
                                    If p.Tag = "nomesottotabella" Then
                                        p.Properties.Value = row("ntab")
                                    End If
                                Next


                                If TypeOf (row("ABBI")) Is JArray Then
                                    Dim Abbinazione As JArray = row("ABBI")

                                    For Each row1 As JObject In Abbinazione
                                        Dim riga As New Dictionary(Of String, String)

                                        riga.Add("TO", row1("TO").ToString)
                                        riga.Add("FROM", row1("FROM").ToString)
                                        SottoAbbinamenti.Add(riga)

                                    Next

                                End If
                            Next
                        End If

                    Case CDati.TipoCampo.Elenco, CDati.TipoCampo.ElencoStati, CDati.TipoCampo.ElencoCheck, CDati.TipoCampo.ElencoUtenti
                        For Each p As DevExpress.XtraVerticalGrid.Rows.EditorRow In ParametriCampo
                            If p.Tag = "elenco" AndAlso Campo.Parametri.ContainsKey("glist") Then
                                For Each e As Object In Elenchi
                                    ' Element 1 of each Elenchi item is compared with glist and
                                    ' element 0 is displayed. There is no early exit, so the last
                                    ' matching item wins.
                                    If e(1) = Campo.Parametri("glist") Then
                                        p.Properties.Value = e(0)
                                    End If
                                Next
                            End If

                            If p.Tag = "DEFVALORE" AndAlso Campo.Parametri.ContainsKey("def") Then
                                p.Properties.Value = Campo.Parametri("def")
                            End If

                            If p.Tag = "SOLOEASY" AndAlso Campo.Parametri.ContainsKey("onlyeasy") Then
                                p.Properties.Value = MMain.NT.CONVBO(Campo.Parametri("onlyeasy"))
                            End If
                        Next

                    Case CDati.TipoCampo.Testo, CDati.TipoCampo.Nota, CDati.TipoCampo.Percentuale, CDati.TipoCampo.Check, CDati.TipoCampo.Valuta, CDati.TipoCampo.NumeroIntero, CDati.TipoCampo.NumeroVirgola, CDati.TipoCampo.Email, CDati.TipoCampo.Link, CDati.TipoCampo.Telefono, CDati.TipoCampo.Html
                        For Each p As DevExpress.XtraVerticalGrid.Rows.EditorRow In ParametriCampo
                            If p.Tag = "DEFVALORE" AndAlso Campo.Parametri.ContainsKey("def") Then
                                p.Properties.Value = Campo.Parametri("def")
                            End If
                        Next
                    Case CDati.TipoCampo.Data
                        For Each p As DevExpress.XtraVerticalGrid.Rows.EditorRow In ParametriCampo
                            If p.Tag = "DEFVALORE" AndAlso Campo.Parametri.ContainsKey("def") Then
                                ' Date defaults are converted to Integer, while the text-like
                                ' types above store the raw value.
                                p.Properties.Value = CInt(Campo.Parametri("def"))
                            End If
                        Next

                End Select

                ' Runs for every type after the Select, so the barcode and encryption rows are
                ' filled whenever those tagged rows and keys exist.
                For Each p In ParametriCampo
                    If p.Tag = "codicebarre" AndAlso Campo.Parametri.ContainsKey("BARCODE") Then
                        p.Properties.Value = MMain.NT.CONVBO(Campo.Parametri("BARCODE"))
                    End If

                    If p.Tag = "criptaggio" AndAlso Campo.Parametri.ContainsKey("CRIPTDATA") Then
                        p.Properties.Value = MMain.NT.CONVBO(Campo.Parametri("CRIPTDATA"))
                        ' CampoCriptato keeps the encryption flag as it was loaded.
                        CampoCriptato = p.Properties.Value
                    End If
                Next

            Catch ex As Exception
                ' Errors are recorded with code "900DD" and a "(table-field)" prefix and are not
                ' rethrown, so the grids can stay partly filled. The message is shown only when
                ' MMain.FM exists.
                MMain.Errore.CodiceErrore = "900DD"
                MMain.Errore.MessaggioErrore = "(" & _Campo.NomeTabella & "-" & _Campo.NomeCampo & ") " & ex.Message
                If Not IsNothing(MMain.FM) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)

            Finally
                VGridControl2.EndDataUpdate()
                VGridControl1.EndDataUpdate()
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Writes the same row as the Campo setter but does not lock it; assigning Campo afterwards
    ''' overwrites the value and makes the row read-only.
    ''' </summary>
    Public WriteOnly Property NomeTabella As String
        Set(value As String)
            row.Properties.Value = value
        End Set
    End Property

    ''' <summary>
    ''' A plain stored flag; nothing in this part of the form reads it.
    ''' </summary>
    Public Property DatoAggiuntivo As Boolean
        Get
            Return _DatoAggiuntivo
        End Get
        Set(value As Boolean)
            _DatoAggiuntivo = value
        End Set
    End Property


End Class
