' Loads one table-definition row into this editor form and writes the edited result back to it.
' Setting RigaTabella copies the row into a detached working row, Riga. It then fills the grid
' rows and the field-name combo lists from so_fields, and unpacks the JSON "param" column into
' grid values and the form's collections (extractions, triggers, modifiers and others).
' SimpleButton4_Click commits pending grid edits and creates the rows subtable when a Documento
' type lacks one. It then rebuilds "param" through PreparaDizionario and copies Riga over the
' original row. The setter has to run first, because the handler relies on Riga, NomeTabellaText
' and TipoTabella, which the setter fills.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Zenrerex.CDati
Partial Class FTabella
    Inherits DevExpress.XtraEditors.XtraForm

    Public Property RigaTabella As DataRow
        Get
            Return _RigaTabella
        End Get
        Set(value As DataRow)
            Dim rd As Object
            _RigaTabella = value
            ' NewRow gives a detached row with the same columns, and copying ItemArray makes Riga
            ' an editable copy, so grid edits stay off the original row until the save handler
            ' copies Riga back.
            Riga = _RigaTabella.Table.NewRow
            Riga.ItemArray = _RigaTabella.ItemArray
            NomeTabellaText = Riga("tablename")

            ' The caption shows the table name and its field count, e.g. "ordini (12 fields)" when
            ' NumeroCampi returns 12 and TR("FIELDS") returns "Fields".
            Text = Riga("tablename") & " (" & MMain.DB.NumeroCampi(Riga("tablename"), MMain.NT.Sistema).ToString & " " & LCase(MMain.NT.TR("FIELDS")) & ")"

            row24.Properties.Value = Riga("lgroup")
            ' An eli of 0 hides and unchecks row12, and any other value shows and checks it; the
            ' save handler writes CONVBO of row12 back into eli.
            If Riga("eli") = 0 Then
                row12.Visible = False
                row12.Properties.Value = False
            Else
                row12.Visible = True
                row12.Properties.Value = True
            End If

            Dim T12 As DataRow
            ' Replace doubles single quotes so a name such as O'Neil goes into the literal as
            ' 'O''Neil'; this query lists every field of the table for RepositoryItemComboBox1.
            Dim T As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(Riga("tablename"), "'", "''") & "' ORDER BY fieldname")
            For Each T12 In T.Rows
                RepositoryItemComboBox1.Items.Add(T12("fieldname"))
            Next

            ' Only fieldtype 2 fields are offered here, each in brackets such as "[qta]", after a
            ' blank first entry that lets the user choose none.
            T = MMain.NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(Riga("tablename"), "'", "''") & "' and fieldtype=2 ORDER BY fieldname")
            RepositoryItemComboBox2.Items.Add("")
            For Each T12 In T.Rows
                RepositoryItemComboBox2.Items.Add("[" & T12("fieldname") & "]")
            Next

            ' Same pattern as above, restricted to fields of type 12 or 27.
            T = MMain.NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(Riga("tablename"), "'", "''") & "' and (fieldtype=12 or fieldtype=27) ORDER BY fieldname")
            RepositoryItemComboBox5.Items.Add("")
            For Each T12 In T.Rows
                RepositoryItemComboBox5.Items.Add("[" & T12("fieldname") & "]")
            Next

            ' Deserializing into Dictionary(Of String, Object) leaves nested objects as JObject
            ' and arrays as JArray, which is why later code casts entries to those types; an empty
            ' param gives Nothing, which is replaced by an empty dictionary so every key falls
            ' back to its default.
            Dim JSON As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Riga("param"))
            If IsNothing(JSON) Then JSON = New Dictionary(Of String, Object)
            If JSON.ContainsKey("tastyle") Then
                ' Only "cell" selects the CELL label; "table", any other value or a missing key
                ' all show TABLE.
                If JSON("tastyle") = "table" Then
                    row26.Properties.Value = MMain.NT.TR("TABLE")
                ElseIf JSON("tastyle") = "cell" Then
                    row26.Properties.Value = MMain.NT.TR("CELL")
                Else
                    row26.Properties.Value = MMain.NT.TR("TABLE")
                End If
            Else
                row26.Properties.Value = MMain.NT.TR("TABLE")
            End If

            ' If list_layout is absent, or a key inside it is missing, the text rows are left
            ' empty and the row height (row11) defaults to 25.
            If JSON.ContainsKey("list_layout") Then
                Dim JS As JObject = JSON("list_layout")
                Dim JT As JToken
                If JS.TryGetValue("title", JT) Then
                    row.Properties.Value = JS("title").ToString
                Else
                    row.Properties.Value = ""
                End If
                If JS.TryGetValue("subtitle", JT) Then
                    row2.Properties.Value = JS("subtitle").ToString
                Else
                    row2.Properties.Value = ""
                End If
                If JS.TryGetValue("value", JT) Then
                    row3.Properties.Value = JS("value").ToString
                Else
                    row3.Properties.Value = ""
                End If
                If JS.TryGetValue("HR", JT) Then
                    row11.Properties.Value = JS("HR").ToObject(Of Integer)
                Else
                    row11.Properties.Value = 25
                End If
                If JS.TryGetValue("image", JT) Then
                    row25.Properties.Value = JS("image").ToString
                Else
                    row25.Properties.Value = ""
                End If
            Else
                row.Properties.Value = ""
                row2.Properties.Value = ""
                row3.Properties.Value = ""
                row11.Properties.Value = 25
                row25.Properties.Value = ""
            End If

            ' The stored TTYPE code is matched against the second column of TipiTabelle, and that
            ' entry's first column is shown in row1; if nothing matches, row1 keeps its previous
            ' value. Without TTYPE the first type is shown, but TipoTabella is not assigned.
            If JSON.ContainsKey("TTYPE") Then
                TipoTabella = JSON("TTYPE")
                For Each rd In MMain.DB.TipiTabelle
                    If rd(1) = JSON("TTYPE") Then
                        row1.Properties.Value = rd(0)
                        Exit For
                    End If
                Next
            Else
                row1.Properties.Value = MMain.DB.TipiTabelle(0)(0)
            End If

            If JSON.ContainsKey("TACC") Then
                row4.Properties.Value = MMain.NT.CONVBO(JSON("TACC"))
            Else
                row4.Properties.Value = False
            End If

            If JSON.ContainsKey("SEXP") Then
                row9.Properties.Value = MMain.NT.CONVBO(JSON("SEXP"))
            Else
                row9.Properties.Value = False
            End If

            If JSON.ContainsKey("HELP") Then
                row19.Properties.Value = JSON("HELP")
            Else
                row19.Properties.Value = ""
            End If

            If JSON.ContainsKey("HELPM") Then
                row20.Properties.Value = JSON("HELPM")
            Else
                row20.Properties.Value = ""
            End If

            If JSON.ContainsKey("listrowcolor") Then
                row29.Properties.Value = JSON("listrowcolor")
            Else
                row29.Properties.Value = ""
            End If

            ' The existing collection is emptied, then replaced by the fields_data value when that
            ' key is present.
            FiltriMobile.Clear()
            If JSON.ContainsKey("fields_data") Then
                FiltriMobile = JSON("fields_data")
            End If

            row23.Properties.Value = False
            TemplatePromemoria.Clear()
            ' reminder.A equal to 1 ticks row23, and the template is loaded whatever A holds.
            If JSON.ContainsKey("reminder") Then
                Dim JR As JObject = JSON("reminder")
                If CInt(JR("A")) = 1 Then
                    row23.Properties.Value = True
                End If
                TemplatePromemoria = JR("template")
            End If

            row27.Properties.Value = False
            If JSON.ContainsKey("rdev") Then
                row27.Properties.Value = MMain.NT.CONVBO(JSON("rdev"))
            Else
                row27.Properties.Value = False
            End If

            row30.Properties.Value = False
            If JSON.ContainsKey("sortcoldetail") Then
                row30.Properties.Value = MMain.NT.CONVBO(JSON("sortcoldetail"))
            Else
                row30.Properties.Value = False
            End If

            row31.Properties.Value = False
            If JSON.ContainsKey("processai") Then
                row31.Properties.Value = MMain.NT.CONVBO(JSON("processai"))
            Else
                row31.Properties.Value = False
            End If

            If JSON.ContainsKey("descai") Then
                row32.Properties.Value = JSON("descai")
            Else
                row32.Properties.Value = ""
            End If

            TabelleAggiuntive.Clear()
            If JSON.ContainsKey("additionals_tables") Then
                Dim JA As JArray = JSON("additionals_tables")
                For Each rd In JA
                    Dim rdd As JValue = rd
                    ' Each name is lowercased in place and compared case-insensitively with those
                    ' already kept, so ["Clienti","clienti","Ordini"] yields "clienti" and
                    ' "ordini".
                    rdd.Value = LCase(rdd.Value)
                    Dim J As Boolean = False
                    For Each rdj As JValue In TabelleAggiuntive
                        If LCase(rdj.Value) = LCase(rdd.Value) Then
                            J = True
                            Exit For
                        End If
                    Next
                    If J = False Then TabelleAggiuntive.Add(rd)
                Next
            End If

            TabelleDuplicazione.Clear()
            If JSON.ContainsKey("duplications_tables") Then
                Dim JA As JArray = JSON("duplications_tables")
                For Each rd In JA
                    Dim rdd As JValue = rd
                    TabelleDuplicazione.Add(rdd.ToString)
                Next
            End If

            CampiDuplicazioneSpeciali.Clear()
            If JSON.ContainsKey("duplications_fields") Then
                Dim JA As JArray = JSON("duplications_fields")
                For Each rd In JA
                    ' Each entry must carry tablename; its fields token is stored unchanged for
                    ' PreparaDizionario to write back.
                    Dim RO As JObject = rd
                    Dim RN As New Dictionary(Of String, Object)
                    RN.Add("tablename", RO("tablename").ToString)
                    RN.Add("fields", RO("fields"))
                    CampiDuplicazioneSpeciali.Add(RN)
                Next
            End If

            'estrazioni
            'trigger di lettura
            'trigger di scrittura
            'documenti in sospeso
            'modificatori
            'note
            'filtri automatici
            Estrazioni.Clear()
            ' Each array element is cast to JObject, so these arrays must hold objects; the same
            ' clear-then-fill pattern loads the read and write triggers, pending documents,
            ' modifiers, notes, FRULE and SPLIT lists.
            If JSON.ContainsKey("extractions") Then
                Dim JA As JArray = JSON("extractions")
                For Each rd In JA
                    Dim RO As JObject = rd
                    Estrazioni.Add(RO)
                Next
            End If

            TriggerLettura.Clear()
            If JSON.ContainsKey("trigger") Then
                Dim JA As JArray = JSON("trigger")
                For Each rd In JA
                    Dim RO As JObject = rd
                    TriggerLettura.Add(RO)
                Next
            End If

            TriggerScrittura.Clear()
            If JSON.ContainsKey("triggerw") Then
                Dim JA As JArray = JSON("triggerw")
                For Each rd In JA
                    Dim RO As JObject = rd
                    TriggerScrittura.Add(RO)
                Next
            End If

            DocumentiInSospeso.Clear()
            If JSON.ContainsKey("DIS") Then
                Dim JA As JArray = JSON("DIS")
                For Each rd In JA
                    Dim RO As JObject = rd
                    DocumentiInSospeso.Add(RO)
                Next
            End If

            Modificatori.Clear()
            If JSON.ContainsKey("MOD") Then
                Dim JA As JArray = JSON("MOD")
                For Each rd In JA
                    Dim RO As JObject = rd
                    Modificatori.Add(RO)
                Next
            End If

            Commenti.Clear()
            If JSON.ContainsKey("NOTE") Then
                Dim JA As JArray = JSON("NOTE")
                For Each rd In JA
                    Dim RO As JObject = rd
                    Commenti.Add(RO)
                Next
            End If

            RegoleF.Clear()
            If JSON.ContainsKey("FRULE") Then
                Dim JA As JArray = JSON("FRULE")
                For Each rd In JA
                    Dim RO As JObject = rd
                    RegoleF.Add(RO)
                Next
            End If

            'ripartitori
            Ripartitori.Clear()
            If JSON.ContainsKey("SPLIT") Then
                Dim JA As JArray = JSON("SPLIT")
                For Each rd In JA
                    Dim RO As JObject = rd
                    Ripartitori.Add(RO)
                Next
            End If
            ' FIELDSUB, FIELDSEARCH and FIELDQTA are read with ToString, so all three keys must
            ' exist; IFNEW is optional, and without it CodiceBarre_Nuovo keeps its current value.
            If JSON.ContainsKey("BARCODE") Then
                Dim RO As JObject = JSON("BARCODE")   '{"FIELDSUB" : "fieldsub", "FIELDSEARCH" : "fieldsearch", "FIELDQTA" : "fieldqta", "IFNEW" => 1}
                CodiceBarre_CampoSottoTabella = RO("FIELDSUB").ToString
                CodiceBarre_CampoRicerca = RO("FIELDSEARCH").ToString
                CodiceBarre_CampoQta = RO("FIELDQTA").ToString
                Dim JT As JToken
                If RO.TryGetValue("IFNEW", JT) Then
                    CodiceBarre_Nuovo = RO("IFNEW")
                End If
            End If

            ' TipoTabellaAttuale takes the same stored TTYPE that TipoTabella received above.
            If JSON.ContainsKey("TTYPE") Then
                TipoTabellaAttuale = JSON("TTYPE")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Saves the edited definition, first creating the rows subtable a Documento type needs.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click

        ' CloseEditor and PostEditor push any cell still being edited into the grid rows, so the
        ' values read below include the user's last change.
        VGridControl1.CloseEditor()
        VGridControl2.CloseEditor()

        VGridControl1.PostEditor()
        VGridControl2.PostEditor()

        ' row1 holds the display text of the type, which is converted back to its TipoModulo value
        ' here.
        Dim TipoScelto As TipoModulo = MMain.DB.TipiModuliTONumero(row1.Properties.Value)

        ' A Documento needs a subtable named after the table plus SuffissoRighe; answering No
        ' here, or a failed CreaTabella, exits before anything is saved.
        If TipoScelto = TipoModulo.Documento AndAlso Not MMain.NT.Sistema.ListaTabelle.Contains(NomeTabellaText & MMain.NT.SuffissoRighe) Then
            If MMain.NT.CBOX(MMain.NT.TR("OCCREATESUBTABLE") & " " & NomeTabellaText & MMain.NT.SuffissoRighe & "." & MMain.NT.TR("PROCEDE"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                Exit Sub
            End If
            If Not MMain.DB.CreaTabella(NomeTabellaText & MMain.NT.SuffissoRighe, MMain.NT.Sistema, MMain.Errore, False) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Sub
            End If
            MMain.DB.SalvainSyncBOX(MMain.NT.Sistema, "so_tables", NomeTabellaText & MMain.NT.SuffissoRighe, 0)

            ' When the form was opened from the table editor, the new so_tables row is copied into
            ' the editor's DataTable so the subtable appears in its list. Every column of T12 must
            ' also exist in that DataTable, and Rows(0) relies on CreaTabella having inserted the
            ' row.
            If DaEditor And Not IsNothing(MMain.FM.PaginaOpzioni) Then
                Dim T12 As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_tables WHERE tablename='" & Replace(NomeTabellaText & MMain.NT.SuffissoRighe, "'", "''") & "'")

                RigaNuova = _RigaTabella.Table.NewRow
                For Each CC As DataColumn In T12.Columns
                    RigaNuova(CC.ColumnName) = T12.Rows(0)(CC.ColumnName)
                Next

                ' The numeric permission columns are turned into category strings through
                ' GeneraStringaCategorieUtenti for the editor's text columns.
                RigaNuova("tvisualizzabile") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, CDbl(T12.Rows(0)("displayable")))
                RigaNuova("teliminabile") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, CDbl(T12.Rows(0)("eliminable")))
                RigaNuova("teditabile") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, CDbl(T12.Rows(0)("editable")))
                RigaNuova("tscaricabile_si") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, CDbl(T12.Rows(0)("syncyes")))
                RigaNuova("tscaricabile_sel") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, CDbl(T12.Rows(0)("syncsel")))
                RigaNuova("NN") = True
                RigaNuova("CC") = 0
                RigaNuova("DD") = 0

                _RigaTabella.Table.Rows.Add(RigaNuova)
                MODATT = True
            End If
            ' Base tables are reloaded so ListaTabelle and the other lists include the newly
            ' created subtable.
            MMain.DB.CaricaTabelleBase(MMain.NT.Sistema, MMain.Errore)
            CreataTabella = True
        End If

        Riga("lgroup") = row24.Properties.Value
        'Costruisce il dizionario dei parametri e lo aggiunge
        Dim S As String = JsonConvert.SerializeObject(PreparaDizionario(TipoScelto))
        If Riga("param") <> S Then
            MODATT = True
            Riga("param") = S
            Riga("NN") = True
            Riga("eli") = MMain.NT.CONVBO(row12.Properties.Value)
            Riga("CC") = Riga("eli")
            ' On a change away from Documento, the table's fields sitting in panels '-2' or '-4'
            ' are moved to no panel, with tid set to NTID. Every field of the table is then queued
            ' for sync, and a failed UPDATE shows its error without stopping the sync loop.
            If TipoScelto <> TipoTabella AndAlso TipoTabella = TipoModulo.Documento Then
                If Not MMain.NT.Sistema.EseguiSQL("UPDATE so_fields SET tid=" & MMain.NT.NTID.ToString & ", panel='',panelindex = 0 WHERE (panel='-2' OR panel='-4') and tablename='" & Replace(NomeTabellaText, "'", "''") & "'", MMain.Errore, "DDD", False) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Dim T As DataTable = MMain.NT.Sistema.Tabella("SELECT gguid from so_fields WHERE tablename='" & Replace(NomeTabellaText, "'", "''") & "'")
                For Each RF As DataRow In T.Rows
                    MMain.DB.SalvainSyncBOX(MMain.NT.Sistema, "so_fields", RF("gguid"), 0)
                Next

            End If
        End If

        ' Only here does the original row receive the edited values, including lgroup, which is
        ' written even when param is unchanged.
        _RigaTabella.ItemArray = Riga.ItemArray
        ' From the table editor, the whole table list is saved and then synchronised silently.
        If DaEditor And Not IsNothing(MMain.FM.PaginaOpzioni) Then
            MMain.FM.PaginaOpzioni.CEditorTabelle1.Salva(MMain.Errore)
            MMain.FM.SincronizzaSilenzioso()
        End If

        ' The button caption decides the outcome: the translated OK closes the form, and any other
        ' caption keeps it open and shows the subtable-saved confirmation.
        If SimpleButton4.Text = MMain.NT.TR("OK") Then
            Close()
        Else
            MMain.FM.VisualizzaConferma(MMain.NT.TR("SAVESUBTABLESUCCESS"))
        End If
    End Sub

End Class
