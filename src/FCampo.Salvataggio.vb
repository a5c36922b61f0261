' Commits pending edits in both vertical grids, validates what the user entered, then rebuilds
' Campo from the grid rows and from the tag-keyed rows in ParametriCampo before persisting it
' through DB.SalvaCampo. Checks run in a fixed order: name and labels, then the criptaggio toggle,
' which can open a modal FChiaveCifratura dialog and update every row of the target table, then
' type-specific checks chosen through the type list from DB.ElencoTipoCampi. An empty Campo.GGUID
' selects the create path and any other value selects the update path. Both paths clear the same
' cached collections on DB afterwards. The handler also reads form state: Campo, CampoCriptato,
' Riga, EditorCampi, and the lists Elenchi, Alberi and Contatori, whose entries are matched on
' element 0 and stored from element 1.
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraEditors
Imports DevExpress.XtraVerticalGrid.Rows
Imports DevExpress.XtraVerticalGrid.ViewInfo
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Imports DevExpress.Data
Imports DevExpress.Data.Helpers
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraTreeList.Nodes

Partial Friend Class FCampo
    Inherits XtraForm

    ''' <summary>
    ''' A failed check returns before Campo is saved. Steps that already ran are not undone, such as
    ''' the hyphen replacement in row2 or a confirmed table update for criptaggio. Exceptions from
    ''' anywhere except the inner sync block end in the Catch at the bottom.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click

        Try

            ' Closing and posting the active editor of each grid moves a value still being typed
            ' in an open cell into Properties.Value. Without this, the checks below would read the
            ' previous value of that cell.
            VGridControl1.CloseEditor()
            VGridControl1.PostEditor()
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()

            ' Name rules apply only when creating. For an existing field, row2 is not checked
            ' here, although it is still copied into NomeCampo further down.
            If Campo.GGUID = "" Then
                If row2.Properties.Value = "" Then
                    FM.VisualizzaErrore(NT.TR("NAMENEWFIELD"))
                    Exit Sub
                End If
                If NT.IsCaratteriVietati(row2.Properties.Value) Then
                    FM.VisualizzaErrore(NT.TR("WRONGCHARFIELD"))
                    Exit Sub
                End If
                VGridControl1.BeginDataUpdate()
                ' The replacement runs only after the forbidden-character check has passed, so for
                ' example "data-fine" is saved as "data_fine". BeginDataUpdate and EndDataUpdate
                ' make the grid refresh once for the change.
                row2.Properties.Value = Replace(row2.Properties.Value, "-", "_")
                VGridControl1.EndDataUpdate()
            End If
            ' Both labels are required on the create path and the update path alike.
            If row3.Properties.Value = "" Then
                FM.VisualizzaErrore(NT.TR("INSERTLABELFIELD"))
                Exit Sub
            End If
            If row4.Properties.Value = "" Then
                FM.VisualizzaErrore(NT.TR("INSERTLABELCOLUMN"))
                Exit Sub
            End If


            ' Only the row tagged criptaggio takes part here. CampoCriptato holds the state the
            ' field had before this edit, and it is used both to restore the checkbox and to
            ' detect a change.
            For Each M As EditorRow In ParametriCampo
                If M.Tag = "criptaggio" Then
                    If M.Properties.Value = True Then
                        ' Turning the flag on when NT.Sistema has no ChiaveCifratura opens the key
                        ' dialog modally in PrimaVolta mode for the table named in row.
                        If NT.Sistema.ChiaveCifratura = "" Then
                            Dim FK As New FChiaveCifratura
                            FK.TopMost = True
                            FK.Sistema = NT.Sistema
                            FK.NomeTabella = row.Properties.Value
                            FK.TipoInserimento = FChiaveCifratura.Tipo.PrimaVolta
                            FK.ShowDialog()
                            ' If the dialog leaves the key empty or is not confirmed, the checkbox
                            ' goes back to CampoCriptato and the save stops. Otherwise
                            ' CampoCriptato becomes True. Example: it was False, the user ticks it
                            ' and sets a key, so CampoCriptato is now True and the comparison
                            ' below finds no change, which means no confirmation and no table
                            ' update in this pass.
                            If NT.Sistema.ChiaveCifratura = "" Or FK.Confermato = False Then
                                VGridControl2.BeginDataUpdate()
                                M.Properties.Value = CampoCriptato
                                VGridControl2.EndDataUpdate()
                                FM.VisualizzaErrore(NT.TR("STOPSAVE"))
                                Exit Sub
                            Else
                                CampoCriptato = M.Properties.Value
                            End If

                        End If
                    End If
                    ' A change reaches this point when the flag is switched off, or switched on
                    ' while a key already existed. The user must confirm through a yes/no box.
                    If M.Properties.Value <> CampoCriptato Then
                        Dim Testo As String = ""
                        If M.Properties.Value = False Then
                            Testo = NT.TR("DISABLECRIPTDATA")
                        Else
                            Testo = NT.TR("ENABLECRIPTDATA")
                        End If
                        Dim Scelta = NT.CBOX(Testo, FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK")

                        If (Scelta = FMessaggio.TipoMessaggio.Si) Then
                            ' On yes, every row of the named table gets a new tid from NT.NTID(),
                            ' and all its gguid values are queued through DB.SalvaMultiInSyncBox.
                            ' CampoCriptato is not updated after this succeeds. If a later check
                            ' stops the save, the next click asks again and reruns the update.
                            If NT.Sistema.EseguiSQL("UPDATE " & row.Properties.Value & " SET tid=" & NT.NTID(), Errore, "K1") = False Then
                                VGridControl2.BeginDataUpdate()
                                M.Properties.Value = CampoCriptato
                                VGridControl2.EndDataUpdate()
                                FM.VisualizzaErrore(Errore.MessaggioErrore)
                                Exit Sub
                            End If
                            DB.SalvaMultiInSyncBox(NT.Sistema, row.Properties.Value, "SELECT gguid FROM " & row.Properties.Value, 0)
                        Else
                            VGridControl2.BeginDataUpdate()
                            M.Properties.Value = CampoCriptato
                            VGridControl2.EndDataUpdate()
                            FM.VisualizzaErrore(NT.TR("STOPSAVE"))
                            Exit Sub
                        End If
                    End If


                End If

            Next

            ' Elenco is indexed by the type text shown in row1. Element 0 of an entry is the
            ' CDati.TipoCampo, and element 1 is used on the create path to group related types.
            Dim Elenco = DB.ElencoTipoCampi(True)
            Dim Tipo = CType(Elenco(row1.Properties.Value)(0), CDati.TipoCampo)


            ' These checks only read ParametriCampo rows by Tag. Each returns on the first bad
            ' value. Negative sizes are rejected, but zero passes.
            Select Case Tipo
                Case CDati.TipoCampo.Immagine
                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "MAXW" AndAlso R.Properties.Value < 0 Then
                            FM.VisualizzaErrore(NT.TR("WIDTHMAX0"))
                            Exit Sub
                        End If
                        If R.Tag = "MAXH" AndAlso R.Properties.Value < 0 Then
                            FM.VisualizzaErrore(NT.TR("HEIGHTMAX0"))
                            Exit Sub
                        End If
                    Next
                ' A global counter must have a counter selected in the contatore row.
                Case CDati.TipoCampo.ContatoreGlobale
                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "contatore" AndAlso R.Properties.Value = "" Then
                            FM.VisualizzaErrore(NT.TR("SELECTCOUNTER!"))
                            Exit Sub
                        End If
                    Next
                ' A negative ND is rejected and zero is accepted, for both decimal and percentage
                ' types.
                Case CDati.TipoCampo.NumeroVirgola, CDati.TipoCampo.Percentuale
                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "ND" AndAlso R.Properties.Value < 0 Then
                            FM.VisualizzaErrore(NT.TR("WRONGDECIMALNUMBER"))
                            Exit Sub
                        End If
                    Next
                Case CDati.TipoCampo.Valuta
                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "ND" AndAlso R.Properties.Value < 0 Then
                            FM.VisualizzaErrore(NT.TR("WRONGDECIMALNUMBER"))
                            Exit Sub
                        End If

                        ' A currency type also needs a non-empty cult row, in addition to the ND
                        ' rule.
                        If R.Tag = "cult" AndAlso R.Properties.Value = "" Then
                            FM.VisualizzaErrore(NT.TR("SELECTCURRENCY!"))
                            Exit Sub
                        End If

                    Next
                Case CDati.TipoCampo.SottoTabella
                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "tablename" AndAlso R.Properties.Value = "" Then
                            FM.VisualizzaErrore(NT.TR("SELECTTABLESUBTABLE!"))
                            Exit Sub
                        End If
                    Next
                ' The elenco row must be non-empty and equal element 0 of some entry in Elenchi.
                ' If no row carries the elenco tag at all, Trovato stays False and the save stops
                ' too. Exit For leaves only the inner Elenchi loop.
                Case CDati.TipoCampo.Elenco, CDati.TipoCampo.ElencoStati, CDati.TipoCampo.ElencoCheck
                    Dim Trovato As Boolean = False
                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "elenco" Then
                            If R.Properties.Value = "" Then
                                FM.VisualizzaErrore(NT.TR("SELECTLIST!"))
                                Exit Sub
                            End If
                            For Each L In Elenchi
                                If L(0) = R.Properties.Value Then Trovato = True : Exit For
                            Next
                        End If
                    Next
                    If Trovato = False Then
                        FM.VisualizzaErrore(NT.TR("NOEXISTLIST!"))
                        Exit Sub
                    End If
                ' Same rule as for lists, checked against Alberi and the albero row.
                Case CDati.TipoCampo.Albero
                    Dim Trovato As Boolean = False
                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "albero" Then
                            If R.Properties.Value = "" Then
                                FM.VisualizzaErrore(NT.TR("SELECTTREE!"))
                                Exit Sub
                            End If
                            For Each L In Alberi
                                If L(0) = R.Properties.Value Then Trovato = True : Exit For
                            Next
                        End If
                    Next
                    If Trovato = False Then
                        FM.VisualizzaErrore(NT.TR("NOEXISTTREE!"))
                        Exit Sub
                    End If


            End Select

            ' From here on, Campo is overwritten with the grid values. Nothing has been written by
            ' this block until DB.SalvaCampo runs.
            Campo.NomeTabella = row.Properties.Value
            Campo.TipoCampo = CType(Elenco(row1.Properties.Value)(0), CDati.TipoCampo)

            ' The name is lowercased and cut to its first 80 characters. For example, a
            ' 100-character name keeps characters 1 to 80.
            Campo.NomeCampo = Mid(LCase(row2.Properties.Value), 1, 80)

            Campo.EtichettaCampo = row3.Properties.Value
            Campo.EtichettaCampo2 = row4.Properties.Value
            ' The row17 checkbox maps to Eli as 1 or 0.
            If row17.Properties.Value = True Then
                Campo.Eli = 1
            Else
                Campo.Eli = 0
            End If

            ' Duplicate checks run only when creating. A match reported by either DB.EsisteCampo
            ' or the direct so_fields query stops the save. NT.CONVAP is applied to both values
            ' before they are placed in the query text.
            If Campo.GGUID = "" Then
                If DB.EsisteCampo(Campo.NomeTabella, Campo.NomeCampo, NT.Sistema) And Campo.GGUID = "" Then
                    FM.VisualizzaErrore(NT.TR("FIELDALREADYEXIST"))
                    Exit Sub
                End If
                Dim dt As DataTable = NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & NT.CONVAP(Campo.NomeTabella) & "' AND fieldname='" & NT.CONVAP(Campo.NomeCampo) & "'")
                If dt.Rows.Count > 0 Then
                    FM.VisualizzaErrore(NT.TR("FIELDALREADYEXIST"))
                    Exit Sub
                End If
            End If

            'larghezza del campo

            Campo.Stile = New Dictionary(Of String, Object)
            ' Stile and Parametri are rebuilt from empty on every save. Any key not added below is
            ' missing from the stored definition, even for an existing field. Each key can be
            ' added with Add only once per save, because a second Add of the same key throws and
            ' ends in E381.
            Campo.Parametri = New Dictionary(Of String, Object)
            If placeholder <> "" Then
                Campo.Parametri.Add("pho", placeholder)
            End If

            ' L starts as Totale. The row5 text is compared with the NT.TR results. If nothing
            ' matches, Stile("L") stays Totale while Campo.Larghezza keeps its previous value.
            Campo.Stile.Add("L", CDati.CCampo.TipLarghezza.Totale)
            If row5.Properties.Value = NT.TR("FULL") Then
                Campo.Larghezza = CDati.CCampo.TipLarghezza.Totale
                Campo.Stile("L") = CDati.CCampo.TipLarghezza.Totale
            End If
            If row5.Properties.Value = NT.TR("HALF") Then
                Campo.Larghezza = CDati.CCampo.TipLarghezza.Mezzo
                Campo.Stile("L") = CDati.CCampo.TipLarghezza.Mezzo
            End If
            If row5.Properties.Value = NT.TR("AQUARTER") Then
                Campo.Larghezza = CDati.CCampo.TipLarghezza.Quarto
                Campo.Stile("L") = CDati.CCampo.TipLarghezza.Quarto
            End If
            If row5.Properties.Value = NT.TR("ONEEIGHTH") Then
                Campo.Larghezza = CDati.CCampo.TipLarghezza.Ottavo
                Campo.Stile("L") = CDati.CCampo.TipLarghezza.Ottavo
            End If

            ' TF gets 0, 1 or 2 depending on which NT.TR text row6 equals, and defaults to 0 when
            ' none matches.
            Campo.Stile.Add("TF", 0)
            If row6.Properties.Value = NT.TR("FONTNORMAL") Then
                Campo.Stile("TF") = 0

            End If
            If row6.Properties.Value = NT.TR("FONTBOLD") Then
                Campo.Stile("TF") = 1

            End If
            If row6.Properties.Value = NT.TR("FONTITALIC") Then
                Campo.Stile("TF") = 2
            End If


            ' The height from row19 is kept both on Campo.Altezza and in Stile under H.
            Campo.Altezza = row19.Properties.Value

            Campo.Stile.Add("H", Campo.Altezza)

            ' Colours are stored as signed ARGB integers. For example, opaque pure red (FFFF0000)
            ' is stored as -65536.
            Dim CDT As Color = CType(row7.Properties.Value, Color)
            Campo.Stile.Add("CDT", CDT.ToArgb)

            Dim CDS As Color = CType(row8.Properties.Value, Color)
            Campo.Stile.Add("CDS", CDS.ToArgb)

            Dim CCT As Color = CType(row9.Properties.Value, Color)
            Campo.Stile.Add("CCT", CCT.ToArgb)

            Dim CCS As Color = CType(row10.Properties.Value, Color)
            Campo.Stile.Add("CCS", CCS.ToArgb)

            Dim CTE As Color = CType(row18.Properties.Value, Color)
            Campo.Stile.Add("CTE", CTE.ToArgb)


            If Campo.GGUID = "" Then
                Dim DATIT = DB.CreaCTabellaDB(NT.Sistema, Campo.NomeTabella)
                Campo.Visualizzabile = DATIT.Visualizzabile
                Campo.Editabile = DATIT.Editabile
                Campo.Eliminabile = DATIT.Eliminabile

            End If

            ' The three permission values are bit masks built by DB.GeneraBitWiseCategorieUtenti
            ' from the category selections in rows 11 to 13.
            Campo.Visualizzabile = DB.GeneraBitWiseCategorieUtenti(NT.Sistema, row11.Properties.Value)
            Campo.Editabile = DB.GeneraBitWiseCategorieUtenti(NT.Sistema, row12.Properties.Value)
            Campo.Eliminabile = DB.GeneraBitWiseCategorieUtenti(NT.Sistema, row13.Properties.Value)

            Campo.VisualizzaColonna = row14.Properties.Value

            Campo.Obbligatorio = row15.Properties.Value
            Campo.diBase = row16.Properties.Value

            ' processai becomes 1 when row20 equals the NT.TR text for YES, 2 when it equals the
            ' text for NO, and 0 for anything else.
            If row20.Properties.Value = NT.TR("YES") Then
                Campo.Parametri.Add("processai", 1)
            ElseIf row20.Properties.Value = NT.TR("NO") Then
                Campo.Parametri.Add("processai", 2)
            Else
                Campo.Parametri.Add("processai", 0)
            End If


            ' NColonne is the number of slots the field uses in the 230 limit checked below. It is
            ' 1 by default, 4 for a geographic position, and 2 for images, document states,
            ' subtables and trees.
            Dim NColonne As Integer = 1
            Select Case Campo.TipoCampo
                Case CDati.TipoCampo.PosizioneGeografica
                    NColonne = 4
                Case CDati.TipoCampo.Pulsante
                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "immagine" Then
                            ' Button fields store the icon number from DB.TipiIconeTONumero and
                            ' the AzioniPulsante collection as it is held by the form.
                            Campo.Parametri.Add("IMAGE", DB.TipiIconeTONumero(R.Properties.Value))
                        End If

                    Next
                    Campo.Parametri.Add("actions", AzioniPulsante)
                Case CDati.TipoCampo.Immagine
                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "MAXW" Then Campo.Parametri.Add("MAXW", R.Properties.Value)
                        If R.Tag = "MAXH" Then Campo.Parametri.Add("MAXH", R.Properties.Value)

                    Next
                    NColonne = 2
                Case CDati.TipoCampo.StatoDocumento
                    Campo.Parametri.Add("state", StatiDocumento)
                    NColonne = 2
                ' The tipo row holds display text. The ElencoFormatiData key whose element 0
                ' equals that text is stored as dtype, and the first match wins. The step tag is
                ' compared through LCase, so "Step" also matches, while every other tag comparison
                ' is case-sensitive.
                Case CDati.TipoCampo.Data
                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "tipo" Then
                            Dim kk As List(Of String) = New List(Of String)(ElencoFormatiData.Keys)
                            For Each Z In kk
                                If R.Properties.Value = ElencoFormatiData(Z)(0) Then Campo.Stile.Add("dtype", Z) : Exit For
                            Next
                        End If
                        If LCase(R.Tag) = "step" Then Campo.Stile.Add("step", R.Properties.Value)
                        If R.Tag = "DEFVALORE" Then Campo.Parametri.Add("def", R.Properties.Value)
                    Next
                Case CDati.TipoCampo.Valuta
                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "ND" Then Campo.Parametri.Add("ND", R.Properties.Value)
                        ' The cult text is compared with "element 0 - element 1" of each
                        ' ElencoTipoValute entry. For example, an entry with elements "A" and "B"
                        ' matches the text "A - B", and it stores its key as CU1 and "B" as CU2.
                        If R.Tag = "cult" Then
                            Dim kk As List(Of String) = New List(Of String)(ElencoTipoValute.Keys)

                            For Each Z In kk
                                If R.Properties.Value = ElencoTipoValute(Z)(0) & " - " & ElencoTipoValute(Z)(1) Then Campo.Parametri.Add("CU1", Z) : Campo.Parametri.Add("CU2", ElencoTipoValute(Z)(1))
                            Next

                        End If
                        ' The boolean rows are passed through NT.CONVBO before storage. Default
                        ' values from DEFVALORE are stored unchanged under def.
                        If R.Tag = "sommasucolonna" Then Campo.Parametri.Add("FCO", NT.CONVBO(R.Properties.Value))
                        If R.Tag = "DEFVALORE" Then Campo.Parametri.Add("def", R.Properties.Value)

                    Next

                Case CDati.TipoCampo.Check, CDati.TipoCampo.NumeroIntero, CDati.TipoCampo.NumeroInteroBIG
                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "DEFVALORE" Then Campo.Parametri.Add("def", R.Properties.Value)

                    Next
                Case CDati.TipoCampo.NumeroVirgola, CDati.TipoCampo.Percentuale
                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "ND" Then Campo.Parametri.Add("ND", R.Properties.Value)
                        If R.Tag = "sommasucolonna" Then Campo.Parametri.Add("FCO", NT.CONVBO(R.Properties.Value))
                        If R.Tag = "DEFVALORE" Then Campo.Parametri.Add("def", R.Properties.Value)
                    Next
                ' The three mapping collections are serialised and parsed back, so Parametri holds
                ' new JArray objects with the same shape as after loading from JSON, not the
                ' form's own lists.
                Case CDati.TipoCampo.SottoTabella
                    Dim Abbin = JsonConvert.SerializeObject(Abbinamenti)
                    Dim Abbinuovo = JsonConvert.SerializeObject(AbbinamentiNuovo)
                    Dim SottoAbbin = JsonConvert.SerializeObject(SottoAbbinamenti)
                    Campo.Parametri.Add("ABBI", JsonConvert.DeserializeObject(Of JArray)(Abbin))
                    Campo.Parametri.Add("ABBINEW", JsonConvert.DeserializeObject(Of JArray)(Abbinuovo))

                    ' ntab, cond and txt are preset so that they exist even if no row carries the
                    ' matching tag. NODUP is assigned through the indexer only when a duplicati
                    ' row exists.
                    Campo.Parametri.Add("ntab", "")
                    Campo.Parametri.Add("cond", "")
                    Campo.Parametri.Add("txt", 0)
                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "tablename" Then Campo.Parametri("ntab") = R.Properties.Value
                        If R.Tag = "cond" Then Campo.Parametri("cond") = R.Properties.Value
                        If R.Tag = "txt" Then Campo.Parametri("txt") = NT.CONVBO(R.Properties.Value)

                        If R.Tag = "duplicati" Then Campo.Parametri("NODUP") = R.Properties.Value

                    Next
                    ' subtab is a one-element JSON array. Its object carries ABBI from
                    ' SottoAbbinamenti, ntab and cond from the nomesottotabella and conds rows,
                    ' and NODUP fixed at 0.
                    Dim LL As List(Of Object) = New List(Of Object)
                    Dim XX As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                    XX.Add("ABBI", JsonConvert.DeserializeObject(Of JArray)(SottoAbbin))
                    XX.Add("ntab", "")
                    XX.Add("cond", "")
                    XX.Add("NODUP", 0)

                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "nomesottotabella" Then XX("ntab") = R.Properties.Value
                        If R.Tag = "conds" Then XX("cond") = R.Properties.Value

                    Next
                    LL.Add(XX)
                    Dim SottoSottoTabella = JsonConvert.SerializeObject(LL)

                    Campo.Parametri.Add("subtab", JsonConvert.DeserializeObject(Of JArray)(SottoSottoTabella))

                    NColonne = 2
                Case CDati.TipoCampo.ElencoUtenti
                    For Each R As EditorRow In ParametriCampo
                        ' Only a SOLOEASY row adds onlyeasy, converted with NT.CONVBO.
                        If R.Tag = "SOLOEASY" Then Campo.Parametri.Add("onlyeasy", NT.CONVBO(R.Properties.Value))
                    Next

                Case CDati.TipoCampo.Elenco, CDati.TipoCampo.ElencoCheck, CDati.TipoCampo.ElencoStati

                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "elenco" Then
                            ' glist stores element 1 of the Elenchi entry whose element 0 equals
                            ' the selected text.
                            For Each L In Elenchi
                                If L(0) = (R.Properties.Value) Then Campo.Parametri.Add("glist", L(1))
                            Next
                        End If
                        If R.Tag = "DEFVALORE" Then Campo.Parametri.Add("def", R.Properties.Value)
                    Next
                Case CDati.TipoCampo.Albero
                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "albero" Then
                            For Each L In Alberi
                                If L(0) = R.Properties.Value Then Campo.Parametri.Add("TREE", L(1)) : Exit For

                            Next
                        End If

                    Next
                    NColonne = 2
                ' The counter row adds element 1 of the matching Contatori entry as gcounter. The
                ' manual flag and the two date field names are stored alongside it.
                Case CDati.TipoCampo.ContatoreGlobale
                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "contatore" Then
                            For Each L In Contatori
                                If L(0) = R.Properties.Value Then Campo.Parametri.Add("gcounter", L(1)) : Exit For
                            Next
                        End If
                        If R.Tag = "manuale" Then Campo.Parametri.Add("man", NT.CONVBO(R.Properties.Value))
                        If R.Tag = "campodata" Then Campo.Parametri.Add("cmpdata", R.Properties.Value)
                        If R.Tag = "campodatasync" Then Campo.Parametri.Add("cmpsync", R.Properties.Value)

                    Next
                ' For these four types, only the duplicate flag and the default value are stored.
                Case CDati.TipoCampo.Link, CDati.TipoCampo.Telefono, CDati.TipoCampo.Email, CDati.TipoCampo.Nota
                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "duplicati" Then Campo.Parametri.Add("NODUP", R.Properties.Value)
                        If R.Tag = "DEFVALORE" Then Campo.Parametri.Add("def", R.Properties.Value)
                    Next
                Case CDati.TipoCampo.Testo
                    For Each R As EditorRow In ParametriCampo
                        If R.Tag = "duplicati" Then Campo.Parametri.Add("NODUP", R.Properties.Value)
                        ' A text field also stores its character count from the ncaratteri row as
                        ' NCAR.
                        If R.Tag = "ncaratteri" Then Campo.Parametri.Add("NCAR", R.Properties.Value)
                        If R.Tag = "DEFVALORE" Then Campo.Parametri.Add("def", R.Properties.Value)
                    Next
            End Select
            ' BARCODE and CRIPTDATA are added for every field type, after the type-specific keys,
            ' whenever the matching row exists.
            For Each R As EditorRow In ParametriCampo
                If R.Tag = "codicebarre" Then Campo.Parametri.Add("BARCODE", NT.CONVBO(R.Properties.Value))
                If R.Tag = "criptaggio" Then Campo.Parametri.Add("CRIPTDATA", NT.CONVBO(R.Properties.Value))

            Next

            'controllo che non esistano più di 230 campi
            Dim tabella = NT.Sistema.Tabella("SELECT gguid FROM so_fields WHERE tablename='" & NT.CONVAP(Campo.NomeTabella) & "'")
            ' primavolta is computed before anything is saved. It is True only when so_fields has
            ' no row for this table yet.
            Dim primavolta As Boolean = False
            If tabella.Rows.Count = 0 Then primavolta = True
            ' The limit applies only when creating. For example, 228 existing plus 2 for an image
            ' gives 230 and passes, while 229 plus 2 gives 231 and stops.
            If Campo.GGUID = "" AndAlso DB.NumeroCampi(Campo.NomeTabella, NT.Sistema) + NColonne > 230 Then
                FM.VisualizzaErrore(NT.TR("LIMITFIELD"))
                Exit Sub
            End If
            ' CampoCorretto is set once every check has passed. When EditorCampi is Nothing, the
            ' form only closes at the Else below and DB.SalvaCampo is not called here.
            CampoCorretto = True
            If IsNothing(EditorCampi) = False Then
                If Campo.GGUID = "" Then
                    ' Create order: save, then queue the "*table|field" key through
                    ' SalvainSyncBOX, run SalvaAntipacchettoCampo, reload EditorCampi, and finally
                    ' update columns. A failure at any step returns with the earlier steps already
                    ' done.
                    If DB.SalvaCampo(Campo, NT.Sistema, Errore, False, False, False) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    Else
                        DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & Campo.NomeTabella & "|" & Campo.NomeCampo, 0)
                        SalvaAntipacchettoCampo(Campo)
                        If EditorCampi.CaricaCampi(Errore) = False Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Exit Sub
                        End If
                        ' Because AndAlso binds looser than And, FM.AggiornaColonne runs only for
                        ' a field shown as a column whose type is not Separatore, Pulsante or
                        ' Html.
                        If Campo.VisualizzaColonna = True And Campo.TipoCampo <> CDati.TipoCampo.Separatore And Campo.TipoCampo <> CDati.TipoCampo.Pulsante And Campo.TipoCampo <> CDati.TipoCampo.Html AndAlso FM.AggiornaColonne(Campo.NomeTabella, Campo.NomeCampo, False, Errore) = False Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)

                            Exit Sub
                        End If
                        ' These caches are emptied after the field exists, so later reads rebuild
                        ' them including it.
                        DB.SottoTabelle.Clear()
                        DB.BoxAlbero.Clear()
                        DB.BoxData.Clear()

                        DB.ElencoTabelleDB.Clear()

                        EditorCampi.CampoAggiunto(Campo.NomeTabella, Campo.NomeCampo)

                        ' After creation, the type combo keeps only the Elenco keys whose element
                        ' 1 equals that of the saved type. For example, if that element is 3, only
                        ' entries with element 1 equal to 3 stay selectable. The table row becomes
                        ' read-only, and the caption shows table.field.
                        Dim ListaTipiCampi As List(Of String) = New List(Of String)(Elenco.Keys)
                        Dim TipoCampoTabella As Integer = -1
                        For Each V In ListaTipiCampi
                            If Elenco(V)(0) = Campo.TipoCampo Then TipoCampoTabella = Elenco(V)(1) : Exit For
                        Next
                        RepositoryItemComboBox2.Items.Clear()
                        For Each V In ListaTipiCampi
                            If Elenco(V)(1) = TipoCampoTabella Then RepositoryItemComboBox2.Items.Add(V)
                        Next
                        row.Properties.ReadOnly = True


                        Text = Campo.NomeTabella & "." & Campo.NomeCampo


                        FM.VisualizzaConferma(NT.TR("ADDEDFIELD"))

                    End If
                Else
                    ' On the update path, NT.SalvaPreAntipacchettoCampo runs before DB.SalvaCampo,
                    ' while the create path calls SalvaAntipacchettoCampo after saving.
                    NT.SalvaPreAntipacchettoCampo(NT.Sistema, Campo)

                    If DB.SalvaCampo(Campo, NT.Sistema, Errore, False, False, False) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    Else
                        DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & Campo.NomeTabella & "|" & Campo.NomeCampo, 0)
                        ' When Riga is set, the grid row is patched in place instead of reloading
                        ' EditorCampi. The label comparison must run before fieldlabel and
                        ' fieldlabel2 are overwritten below, because it reads the old values.
                        If IsNothing(Riga) = False Then
                            If Riga("fieldlabel") <> Campo.EtichettaCampo Or Riga("fieldlabel2") <> Campo.EtichettaCampo2 Then
                                If DB.AggiornaEtichetteSchemiMobili(NT.Sistema, Campo.NomeTabella, Campo.NomeCampo, Campo.EtichettaCampo, Campo.EtichettaCampo2, Errore) = False Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                            End If

                            ' Tcampo is the first Elenco key whose element 0 equals the saved
                            ' type. It stays empty if none matches.
                            Dim Tcampo As String = ""
                            Dim ListaTipiCampi As List(Of String) = New List(Of String)(Elenco.Keys)
                            For Each V In ListaTipiCampi
                                If Elenco(V)(0) = Campo.TipoCampo Then Tcampo = V : Exit For
                            Next
                            ' All row writes sit between BeginDataUpdate and EndDataUpdate so the
                            ' grid refreshes once. Param, style and expression are stored as JSON
                            ' text, and the permission texts are rebuilt from the new bit masks.
                            EditorCampi.CTabella3.VistaGriglia.BeginDataUpdate()
                            Riga("NN") = False
                            Riga("eli") = Campo.Eli
                            Riga("CC") = Campo.Eli
                            Riga("fieldname") = Campo.NomeCampo
                            Riga("fieldlabel") = Campo.EtichettaCampo
                            Riga("fieldlabel2") = Campo.EtichettaCampo2
                            Riga("fieldtype") = Campo.TipoCampo
                            Riga("tcampo") = Tcampo
                            Riga("displayable") = Campo.Visualizzabile
                            Riga("editable") = Campo.Editabile
                            Riga("eliminable") = Campo.Eliminabile
                            If Campo.VisualizzaColonna = True Then Riga("viewcolumn") = 1 Else Riga("viewcolumn") = 0
                            Riga("tvisualizzabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, Riga("displayable"))
                            Riga("teliminabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, Riga("eliminable"))
                            Riga("teditabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, Riga("editable"))


                            If Campo.diBase Then Riga("ofsystem") = 1 Else Riga("ofsystem") = 0

                            If Campo.Obbligatorio Then Riga("obligatory") = 1 Else Riga("obligatory") = 0

                            Riga("param") = Newtonsoft.Json.JsonConvert.SerializeObject(Campo.Parametri)

                            Riga("style") = Newtonsoft.Json.JsonConvert.SerializeObject(Campo.Stile)
                            Riga("expression") = Newtonsoft.Json.JsonConvert.SerializeObject(Campo.Espressione)


                            EditorCampi.CTabella3.VistaGriglia.EndDataUpdate()
                        Else
                            ' Without Riga, the whole field list is reloaded instead.
                            If EditorCampi.CaricaCampi(Errore) = False Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub

                        End If
                        ' The same caches are emptied as on the create path, so both paths leave
                        ' DB in the same state.
                        DB.ElencoTabelleDB.Clear()
                        DB.SottoTabelle.Clear()
                        DB.BoxAlbero.Clear()
                        DB.BoxData.Clear()

                        FM.VisualizzaConferma(NT.TR("FIELDMODIFY"))

                    End If
                End If

                If primavolta Then 'se è la prima volta che si inserisce un campo metto MANUALMENTE l'elenco campi visualizzati personalizzato
                    ' The list_layout title is set for whichever path saved the table's first
                    ' field, but only if so_tables has a row for the table. For a field named
                    ' "codice", the title becomes "[codice]". An existing title is overwritten.
                    Dim T = NT.Sistema.Tabella("SELECT param FROM so_tables WHERE tablename='" & NT.CONVAP(Campo.NomeTabella) & "'")

                    If T.Rows.Count > 0 Then
                        ' A param value that converts to Nothing is replaced by an empty
                        ' dictionary. A missing list_layout is created with empty title, subtitle
                        ' and value and HR set to 25.
                        Dim DP As Dictionary(Of String, Object) = NT.ConvertiInDizionario(T.Rows(0)("param"))
                        If IsNothing(DP) Then DP = New Dictionary(Of String, Object)
                        If DP.ContainsKey("list_layout") = False Then
                            Dim ob As New JObject
                            ob.Add("title", "")
                            ob.Add("subtitle", "")
                            ob.Add("value", "")
                            ob.Add("HR", 25)
                            DP.Add("list_layout", ob)
                        End If
                        ' The cast requires list_layout to be a JObject. Any other stored type
                        ' throws and ends in E381.
                        CType(DP("list_layout"), JObject)("title") = "[" & Campo.NomeCampo & "]"
                        If NT.Sistema.EseguiSQL("UPDATE so_tables SET tid=" & NT.NTID().ToString & ",param='" & NT.CONVAP(JsonConvert.SerializeObject(DP)) & "' WHERE tablename='" & NT.CONVAP(Campo.NomeTabella) & "'", Errore, "12B") = False Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Exit Sub
                        End If
                        ' The updated so_tables row is queued under "*table". Then the options
                        ' page, when open, and the base table data are reloaded.
                        DB.SalvainSyncBOX(NT.Sistema, "so_tables", "*" & Campo.NomeTabella, 0)
                        If IsNothing(FM.PaginaOpzioni) = False Then FM.PaginaOpzioni.CEditorTabelle1.CaricaTabelle(Errore)
                        DB.CaricaTabelleBase(NT.Sistema, Errore)

                    End If
                End If
                ' Cloud sync runs after either path. DB.DASINCRONIZZARE is set first, and any
                ' exception from the sync is swallowed, so a completed save is not reported as
                ' failed.
                If IsNothing(NT.Sistema) = False Then
                    If NT.Sistema.Cloud = True Then
                        Try
                            DB.DASINCRONIZZARE = True
                            FM.SincronizzaSilenzioso()
                        Catch ex As Exception

                        End Try

                    End If
                End If
            Else
                Close()
            End If
        Catch ex As Exception
            ' Every exception not caught by the sync block is reported under code E381 with its
            ' message.
            Errore.CodiceErrore = "E381"
            Errore.MessaggioErrore = ex.Message
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End Try
    End Sub

End Class
