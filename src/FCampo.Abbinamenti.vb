' Handlers for the field editor that edit sub-table field pairings, refill a combo of date fields,
' and create counters and lists without leaving the form. Both pairing handlers first commit
' pending grid edits, check the field name in row2 and take the child table from the
' ParametriCampo row tagged "tablename". Each then opens a modal dialog and rebuilds its list,
' AbbinamentiNuovo or Abbinamenti, from the dialog grid's rows that are not deleted. The counter
' and list handlers act only for the button whose Tag is "0". They save the new item, add it to
' the shared Contatori or Elenchi list and write its name into the matching parameter row.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Partial Class FCampo
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Edits AbbinamentiNuovo in a FSceltaSuTabella grid with parent field, child field and
    ''' mandatory columns. A failed check, a column that cannot be built, or closing the dialog with
    ''' X exits early and leaves the list unchanged.
    ''' </summary>
    Private Sub PremutoAbbinamentiNuovoSottoTabelle(sender As Object, e As EventArgs)


        ' Pending editor values are committed first, so row2 and the parameter rows hold what the
        ' user typed before they are checked.
        VGridControl1.CloseEditor()
        VGridControl2.PostEditor()


        If row2.Properties.Value = "" Then
            FM.VisualizzaErrore(NT.TR("MISSINGFIELDNAME"))
            Exit Sub
        End If


        If NT.IsCaratteriVietati(row2.Properties.Value) Then
            FM.VisualizzaErrore(NT.TR("WRONGCHARFIELD"))
            Exit Sub
        End If

        ' If no parameter row has the "tablename" tag, TabFiglio stays empty and the dialog still
        ' opens.
        Dim TabFiglio = ""

        For Each r In ParametriCampo
            If r.Tag = "tablename" Then
                If r.Properties.Value = "" Then
                    FM.VisualizzaErrore(NT.TR("SELECTFIRSTSUBTABLEM"))
                    Exit Sub
                Else
                    TabFiglio = r.Properties.Value
                End If
            End If
        Next

        Dim FSceltaSuTablellaTemp As New FSceltaSuTabella

        Dim Tab1 As New System.Data.DataTable

        Dim newcol As System.Data.DataColumn
        newcol = New System.Data.DataColumn("tabella1")
        newcol.DataType = System.Type.GetType("System.String")
        Tab1.Columns.Add(newcol)

        newcol = New System.Data.DataColumn("tabella2")
        newcol.DataType = System.Type.GetType("System.String")
        Tab1.Columns.Add(newcol)

        newcol = New System.Data.DataColumn("check")
        newcol.DataType = System.Type.GetType("System.Int32")
        Tab1.Columns.Add(newcol)

        ' The loop below also writes CC, NN, gguid and ind, which Tab1 does not declare itself, so
        ' those columns are expected to come from this call.
        DB.CreaColonneBase(Tab1)

        FSceltaSuTablellaTemp.Text = NT.TR("") & " " & row.Properties.Value & " " & NT.TR("TO") & " " & TabFiglio

        Dim column As GridColumn

        ' The first column offers the fields of the parent table named in row. On failure Errore
        ' carries the message shown below.
        column = DB.AggiungiColonnaGriglia(NT.Sistema, FSceltaSuTablellaTemp.CTabella1.VistaGriglia, FSceltaSuTablellaTemp.CTabella1, New CDati.CCampo("tabella1", row.Properties.Value, CDati.TipoCampo.ElencoCampi), True, Errore, False)

        If IsNothing(column) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        Else
            column.OptionsColumn.FixedWidth = False
            column.Width = 200
            column.AppearanceHeader.Options.UseTextOptions = True
            column.AppearanceHeader.TextOptions.VAlignment = VertAlignment.Center
            column.AppearanceHeader.TextOptions.WordWrap = WordWrap.NoWrap
            column.Caption = NT.TR("FIELDSOF") & " " & row.Properties.Value
        End If

        column = DB.AggiungiColonnaGriglia(NT.Sistema, FSceltaSuTablellaTemp.CTabella1.VistaGriglia, FSceltaSuTablellaTemp.CTabella1, New CDati.CCampo("tabella2", TabFiglio, CDati.TipoCampo.ElencoCampi), True, Errore, False)

        If IsNothing(column) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        Else
            ' The child column's combo gets two extra choices, an empty entry and "[gguidp]", next
            ' to the child table's fields.
            Dim Rep As DevExpress.XtraEditors.Repository.RepositoryItemComboBox = column.ColumnEdit
            Rep.Items.Add("")
            Rep.Items.Add("[gguidp]")
            column.OptionsColumn.FixedWidth = False
            column.Width = 200
            column.AppearanceHeader.Options.UseTextOptions = True
            column.AppearanceHeader.TextOptions.VAlignment = VertAlignment.Center
            column.AppearanceHeader.TextOptions.WordWrap = WordWrap.NoWrap
            column.Caption = NT.TR("FIELDSOF") & " " & TabFiglio
        End If

        ' The mandatory flag is a check column with a fixed width of 75, while the two field
        ' columns stay resizable at 200.
        column = DB.AggiungiColonnaGriglia(NT.Sistema, FSceltaSuTablellaTemp.CTabella1.VistaGriglia, FSceltaSuTablellaTemp.CTabella1, New CDati.CCampo("check", row.Properties.Value, CDati.TipoCampo.Check), True, Errore, False)

        If IsNothing(column) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        Else
            column.OptionsColumn.FixedWidth = True
            column.Width = 75
            column.AppearanceHeader.Options.UseTextOptions = True
            column.AppearanceHeader.TextOptions.VAlignment = VertAlignment.Center
            column.AppearanceHeader.TextOptions.WordWrap = WordWrap.NoWrap
            column.Caption = NT.TR("OBLIGATORY")
        End If

        Dim NuovoAbb As System.Data.DataRow

        ' The grid is seeded with the current pairs. For example {FROM:"a", TO:"b", OBL:1} becomes
        ' a row with tabella1 "a", tabella2 "b" and check 1.
        For Each diz As Dictionary(Of String, Object) In AbbinamentiNuovo
            NuovoAbb = Tab1.NewRow
            NuovoAbb("tabella1") = diz("FROM")
            NuovoAbb("tabella2") = diz("TO")
            NuovoAbb("check") = diz("OBL")
            NuovoAbb("CC") = 0
            NuovoAbb("NN") = False
            NuovoAbb("gguid") = ""
            NuovoAbb("ind") = 0
            Tab1.Rows.Add(NuovoAbb)
        Next


        FSceltaSuTablellaTemp.CTabella1.TabellaDati = Tab1

        FSceltaSuTablellaTemp.Width = 500



        FSceltaSuTablellaTemp.ShowDialog()

        ' Closing with X keeps the previous AbbinamentiNuovo untouched.
        If FSceltaSuTablellaTemp.ChiusoConX Then Exit Sub

        ' The list is replaced and not merged. Rows deleted in the grid are skipped, so removing a
        ' row in the dialog drops that pair.
        AbbinamentiNuovo = New List(Of Object)

        Tab1 = FSceltaSuTablellaTemp.CTabella1.Griglia.DataSource

        For Each r As System.Data.DataRow In Tab1.Rows
            If r.RowState <> DataRowState.Deleted Then

                Dim diz As New Dictionary(Of String, Object)

                diz.Add("FROM", r("tabella1"))
                diz.Add("TO", r("tabella2"))
                diz.Add("OBL", r("check"))

                AbbinamentiNuovo.Add(diz)

            End If

        Next


    End Sub

    ''' <summary>
    ''' Edits Abbinamenti through FAbbinamenti, which receives the current pairs, the parent table
    ''' and field, and the child table. Its title puts the child table before the parent. The list
    ''' is rebuilt only when the dialog reports AbbinamentoCorretto.
    ''' </summary>
    Private Sub PremutoAbbinamentiSottoTabelle(sender As Object, e As EventArgs)

        VGridControl1.CloseEditor()
        VGridControl2.PostEditor()


        If row2.Properties.Value = "" Then
            FM.VisualizzaErrore(NT.TR("MISSINGFIELDNAME"))
            Exit Sub
        End If


        If NT.IsCaratteriVietati(row2.Properties.Value) Then
            FM.VisualizzaErrore(NT.TR("WRONGCHARFIELD"))
            Exit Sub
        End If

        Dim TabFiglio = ""

        For Each r In ParametriCampo
            If r.Tag = "tablename" Then
                If r.Properties.Value = "" Then
                    FM.VisualizzaErrore(NT.TR("SELECTFIRSTSUBTABLEM"))
                    Exit Sub
                Else
                    TabFiglio = r.Properties.Value
                End If
            End If
        Next

        Dim FAbbinamentiTemp As New FAbbinamenti

        FAbbinamentiTemp.Text = NT.TR("") & " " & TabFiglio & " " & NT.TR("TO") & " " & row.Properties.Value
        FAbbinamentiTemp.NomeCampoPadre = row2.Properties.Value
        ' The field being edited is also passed as an extra parent field, so it can be chosen even
        ' when it is not yet stored in the table.
        FAbbinamentiTemp.CampiAggiuntiviPadre.Add(row2.Properties.Value)
        FAbbinamentiTemp.NomeTabellaPadre = row.Properties.Value
        FAbbinamentiTemp.Abbinamenti = Abbinamenti
        FAbbinamentiTemp.NomeTabellaFiglio = TabFiglio


        FAbbinamentiTemp.ShowDialog()

        If FAbbinamentiTemp.AbbinamentoCorretto = False Then Exit Sub

        Abbinamenti = New List(Of Object)

        Dim Tab1 As System.Data.DataTable = FAbbinamentiTemp.CTabella1.Griglia.DataSource

        For Each r As System.Data.DataRow In Tab1.Rows
            If r.RowState <> DataRowState.Deleted Then

                ' Each pair is rebuilt from the dialog columns, with valori going to FROM and
                ' nomecampo to TO, as string-only dictionaries.
                Dim diz As New Dictionary(Of String, String)

                diz.Add("FROM", r("valori"))
                diz.Add("TO", r("nomecampo"))

                Abbinamenti.Add(diz)

            End If
        Next



    End Sub

    ''' <summary>
    ''' Clears the "campodata" parameter and refills the combo tagged "##campoannodata##" with the
    ''' type-18 fields of the table in row. Only the first combo with that tag is filled.
    ''' </summary>
    Private Sub CompilaAnnoData()

        VGridControl1.CloseEditor()
        VGridControl1.PostEditor()

        For Each r In ParametriCampo
            If r.Tag = "campodata" Then
                r.Properties.Value = ""
                Exit For
            End If
        Next

        For Each ctrl In VGridControl2.RepositoryItems
            If TypeOf ctrl Is DevExpress.XtraEditors.Repository.RepositoryItemComboBox Then
                Dim RicevitoreDati As DevExpress.XtraEditors.Repository.RepositoryItemComboBox = ctrl
                If RicevitoreDati.Tag = "##campoannodata##" Then


                    RicevitoreDati.Items.Clear()

                    ' The table name goes through NT.CONVAP before it is placed inside the quoted
                    ' SQL literal.
                    Dim Tab As System.Data.DataTable = NT.Sistema.Tabella("Select fieldname FROM so_fields WHERE fieldtype=18 AND tablename='" & NT.CONVAP(row.Properties.Value) & "' ORDER BY fieldname")

                    ' The empty choice is added only when at least one field exists. With no
                    ' fields the combo stays empty.
                    If Tab.Rows.Count <> 0 Then RicevitoreDati.Items.Add("")

                    For Each r As System.Data.DataRow In Tab.Rows
                        If r.RowState <> DataRowState.Deleted Then
                            ' Names are stored in brackets. For example a field "dt" is offered as
                            ' "[dt]".
                            RicevitoreDati.Items.Add("[" & r("fieldname") & "]")
                        End If
                    Next
                    Tab.Dispose()
                    Exit For
                End If

            End If
        Next




    End Sub

    ''' <summary>
    ''' Creates a counter from the options page's counter editor and selects it in the "contatore"
    ''' row. An empty name cancels. A failed save shows the error and stops before Contatori
    ''' changes.
    ''' </summary>
    Public Sub BottoneNuovoContatore(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        Dim NomeContatore = ""
        Try
            Dim ButtonEdit As ButtonEdit = sender
            If e.Button.Tag = "0" Then


                NomeContatore = NT.CINPUT(NT.TR("COUNTERNAME"), "", False)

                If NomeContatore = "" Then Exit Sub

                Dim Riga = FM.PaginaOpzioni.CEditorContatori1.CTabella6.AggiungiRiga(True)

                ' A new counter starts at 0 with an empty mask.
                Riga("counterlabel") = NomeContatore
                Riga("countervalue") = 0
                Riga("countermask") = ""

                If FM.PaginaOpzioni.CEditorContatori1.Salva(Errore) = False Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If
                ' The gguid is read from the row after saving. Contatori keeps pairs of {name,
                ' gguid}.
                Contatori.Add(New Object() {NomeContatore, Riga("gguid")})


                For Each r In ParametriCampo
                    If r.Tag = "contatore" Then
                        r.Properties.Value = NomeContatore
                        Exit For
                    End If
                Next

            End If


        Catch ex As Exception

            ' Any exception, including a failed cast of sender, is shown as a message and nothing
            ' more happens.
            FM.VisualizzaErrore(ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Creates a list named by the user, opens the list editor on it, then refreshes and selects
    ''' it. The name prompt repeats while so_lists already holds that name, and an empty answer
    ''' exits.
    ''' </summary>
    Public Sub BottoneNuovoElenco(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        Dim NameList = ""
        Dim GListElenco As String
        Dim CampoTemp As CDati.CCampoControllo

        Try
            Dim ButtonEdit As ButtonEdit = sender
            If e.Button.Tag = "0" Then

                NameList = ""

                Dim RipetiDomanda As Boolean = True

                Do While RipetiDomanda
                    RipetiDomanda = False

                    NameList = NT.CINPUT(NT.TR("NAMELIST"), "", False)

                    If NameList = "" Then Exit Sub


                    Dim Tab As System.Data.DataTable = NT.Sistema.Tabella("SELECT listname FROM so_lists WHERE listname='" & NT.CONVAP(NameList) & "'")

                    If Tab.Rows.Count > 0 Then

                        FM.VisualizzaErrore(NT.TR("NO2LISTSAMENAME"))
                        RipetiDomanda = True

                    End If


                Loop

                If NameList = "" Then Exit Sub


                ' An empty key from DB.CreaLista is reported with the same duplicate-name message
                ' as the check above.
                GListElenco = DB.CreaLista(NT.Sistema, NameList, Errore)

                If GListElenco = "" Then
                    FM.VisualizzaErrore(NT.TR("NO2LISTSAMENAME"))

                    Exit Sub
                End If

                ' The editor works on a temporary control field whose only parameter, glist, is
                ' the new list's key.
                CampoTemp = New CDati.CCampoControllo

                CampoTemp.Parametri.Add("glist", GListElenco)

                Dim FEditorElencoTemp As New FEditorElenco
                FEditorElencoTemp.Campo = CampoTemp
                FEditorElencoTemp.ShowDialog()

                ' The options page may not exist here, so its list editor is reloaded only when it
                ' does.
                If IsNothing(FM.PaginaOpzioni) = False Then
                    FM.PaginaOpzioni.CEditorElenchi1.PrimoCaricamento = True
                    FM.PaginaOpzioni.CEditorElenchi1.CaricaElenchi(Errore)
                End If

                FM.SincronizzaSilenzioso()

                For Each ctrl In VGridControl2.RepositoryItems
                    If TypeOf ctrl Is DevExpress.XtraEditors.Repository.RepositoryItemComboBox Then
                        Dim RicevitoreDati As DevExpress.XtraEditors.Repository.RepositoryItemComboBox = ctrl
                        ' Elenchi gets the {name, key} pair only when a combo with this tag is
                        ' found. Without it the list is created but not recorded in Elenchi.
                        If RicevitoreDati.Tag = "##elencoelenchi##" Then
                            RicevitoreDati.Items.Add(NameList)
                            Elenchi.Add(New Object() {NameList, GListElenco})
                            Exit For
                        End If

                    End If

                Next

                For Each r In ParametriCampo
                    If r.Tag = "elenco" Then
                        r.Properties.Value = NameList
                        Exit For
                    End If
                Next

            End If


        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try


    End Sub

End Class
