' Button handlers for a module-settings form. Most of them read a setting from the ParametriModulo
' rows by matching its Tag, open a modal picker or editor, and write the choice into the focused
' row of VGridControl2. Three handlers store their result in form fields instead:
' DocumentiGalleria, Abbinamenti or SottoAbbinamenti. Before reading row values, those three
' commit any pending grid edit. DuplicaDashBoard copies the current user's latest dashboard
' settings for this module to other local users that the user ticks. It updates or inserts
' so_dashboard rows, queues each affected row for sync, and runs one sync at the end.
Imports DevExpress.XtraVerticalGrid.Rows

Partial Friend Class FModulo
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Variabili Private"

    ' Riga di tabella che individua il modulo
    ' Parametri dei moduli
    ' Lista di Abbinamenti dati
    ' Lista dei documenti gestiti da questo modulo
    ' Lista dei sotto-Abbinamenti Dati

#End Region

#Region "Documenti Galleria"

    ''' <summary>
    ''' The gallery editor gets the table name from row1 and the variant table from the first
    ''' oo_sectable parameter, and it works on the current DocumentiGalleria list.
    ''' </summary>
    Private Sub PremutoDocumentiGalleria(sender As Object, e As System.EventArgs)
        ' CloseEditor followed by PostEditor commits a value still being typed in the focused
        ' cell, so row1 and the parameter rows hold what the user sees.
        VGridControl2.CloseEditor()
        VGridControl2.PostEditor()
        Dim Finestra As New FDocumentiGalleria()
        Finestra.NomeTabella = row1.Properties.Value
        For Each pm As EditorRow In ParametriModulo
            ' Exit For keeps the first row tagged oo_sectable. If no row has that tag,
            ' NomeTabellaVariante is never assigned.
            If pm.Tag = "oo_sectable" Then Finestra.NomeTabellaVariante = pm.Properties.Value : Exit For
        Next
        Finestra.DocumentiGalleria = DocumentiGalleria
        Finestra.ShowDialog()
        ' Closing with X discards the dialog's result, and DocumentiGalleria keeps its previous
        ' value.
        If Finestra.ChiusoConX = True Then Exit Sub
        DocumentiGalleria = Finestra.DocumentiGalleria
    End Sub

#End Region

#Region "Abbinamenti dichiarati"

    ''' <summary>
    ''' The focused row's Tag picks the list to edit. For oo_match, Abbinamenti is edited with row1
    ''' as child and oo_rowtablename as parent. For oo_secmatch, SottoAbbinamenti is edited with
    ''' oo_sectable as child and the same parent. For any other tag, both names stay empty, an empty
    ''' list is shown, and the result is stored nowhere.
    ''' </summary>
    Private Sub PremutoAbbinamentiSottoTabelle(sender As Object, e As EventArgs)
        ' Finestra di scelta del CAMPO chiave PADRE a cui abbinare un CAMPO chiave FIGLIO

        VGridControl2.CloseEditor()
        VGridControl2.PostEditor()

        Dim lAbbinamentoEdit As List(Of Object) = New List(Of Object)
        Dim Padre As String = "" ' Nome tabella padre
        Dim Figlio As String = "" ' Nome tabella figlio

        If VGridControl2.FocusedRow.Tag = "oo_match" Then

            lAbbinamentoEdit = Abbinamenti  ' Assegnato per reference

            ' Carica combo FIGLIO
            Figlio = row1.Properties.Value

            ' Carica combo PADRE
            For Each pm As EditorRow In ParametriModulo
                If pm.Tag = "oo_rowtablename" Then Padre = pm.Properties.Value : Exit For
            Next

            ' The oo_match case checks only the parent table. The child name comes from row1 and
            ' is not checked here.
            If Padre = "" Then
                FM.VisualizzaErrore(NT.TR("SELECTADTABTOUSE"))
                Exit Sub
            End If
        End If

        If VGridControl2.FocusedRow.Tag = "oo_secmatch" Then

            lAbbinamentoEdit = SottoAbbinamenti

            For Each pm As EditorRow In ParametriModulo
                If pm.Tag = "oo_sectable" Then Figlio = pm.Properties.Value : Exit For
            Next

            ' The oo_secmatch case needs both the variant table (child) and the row table
            ' (parent), and the checks run in that order. So when both are missing, only the
            ' SELTABVAR error appears.
            If Figlio = "" Then
                FM.VisualizzaErrore(NT.TR("SELTABVAR"))
                Exit Sub
            End If

            For Each pm As EditorRow In ParametriModulo
                If pm.Tag = "oo_rowtablename" Then Padre = pm.Properties.Value : Exit For
            Next

            If Padre = "" Then
                FM.VisualizzaErrore(NT.TR("SELECTADTABTOUSE"))
                Exit Sub
            End If
        End If

        Dim NuovaFinestra As FAbbinamenti = New FAbbinamenti()
        ' The window title is the NT.TR results with Figlio and Padre placed between them, each
        ' part separated by a single space.
        NuovaFinestra.Text = NT.TR("") & " " & Figlio & " " & NT.TR("TO") & " " & Padre
        NuovaFinestra.NomeTabellaPadre = Padre
        NuovaFinestra.Abbinamenti = lAbbinamentoEdit
        NuovaFinestra.NomeTabellaFiglio = Figlio
        NuovaFinestra.ShowDialog()
        ' If the dialog does not report a correct match, neither list is changed.
        If NuovaFinestra.AbbinamentoCorretto = False Then Exit Sub

        ' Andiamo a scaricare la LISTA nella variabile locale
        Dim Tabella As DataTable
        ' The dialog grid's DataSource is read back as a DataTable. Its valori column is the FROM
        ' side of each pair and nomecampo is the TO side.
        Tabella = NuovaFinestra.CTabella1.Griglia.DataSource
        ' A new list replaces the one passed in, so the stored result holds exactly the rows left
        ' in the dialog's grid.
        lAbbinamentoEdit = New List(Of Object)

        For Each riga As DataRow In Tabella.Rows
            ' Rows marked Deleted are skipped; reading a field of a deleted DataRow throws in
            ' ADO.NET.
            If riga.RowState = DataRowState.Deleted Then Continue For
            Dim Abbinamento As New Dictionary(Of String, String)
            ' Each surviving row becomes one two-key dictionary. For example, valori "idcliente"
            ' with nomecampo "cliente" gives FROM=idcliente, TO=cliente.
            Abbinamento.Add("FROM", riga("valori"))
            Abbinamento.Add("TO", riga("nomecampo"))
            lAbbinamentoEdit.Add(Abbinamento)
        Next

        ' The focused row's Tag is read again here to choose where to store the list, so the
        ' result lands in the field that matches the row focused now.
        If VGridControl2.FocusedRow.Tag = "oo_match" Then
            Abbinamenti = lAbbinamentoEdit
        End If

        If VGridControl2.FocusedRow.Tag = "oo_secmatch" Then
            SottoAbbinamenti = lAbbinamentoEdit
        End If

    End Sub

#End Region

#Region "Altre applicazioni"

    ''' <summary>
    ''' Requires a table in row1, offers only that table's fields of type Html or Nota, and writes
    ''' the chosen field into the focused row. An empty choice leaves the value unchanged.
    ''' </summary>
    Public Sub BottoneRigaCampoHtml(sender As Object,
                                    e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        If row1.Properties.Value = "" Then
            FM.VisualizzaErrore(NT.TR("SELECTTABLE"))
            Exit Sub
        End If

        Dim ListaTipi As New List(Of CDati.TipoCampo)
        ListaTipi.Add(CDati.TipoCampo.Html)
        ListaTipi.Add(CDati.TipoCampo.Nota)
        Dim Formula As String = NT.SceltaCampo(row1.Properties.Value, _
                                                NT.Sistema.ElenecoCampiSpecifici(row1.Properties.Value, ListaTipi))
        If Formula = "" Then Exit Sub
        VGridControl2.FocusedRow.Properties.Value = Formula
    End Sub

    ''' <summary>
    ''' Same flow as the Html picker, but the table comes from the first oo_tableimages parameter
    ''' and the list holds that table's image fields.
    ''' </summary>
    Public Sub BottoneRigaCampoImmaginiAggiuntive(sender As Object, _
                                    e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Dim box = DirectCast(sender, DevExpress.XtraEditors.ButtonEdit)

        Dim TabellaImmagine As String = ""
        For Each pm As EditorRow In ParametriModulo
            If pm.Tag = "oo_tableimages" Then TabellaImmagine = pm.Properties.Value : Exit For
        Next
        If TabellaImmagine = "" Then
            FM.VisualizzaErrore(NT.TR("SELADDIMAGE"))
            Exit Sub
        End If

        Dim Formula As String = NT.SceltaCampo(TabellaImmagine, _
                                                NT.Sistema.ElencoCampiImmagini(TabellaImmagine))
        If Formula = "" Then Exit Sub
        VGridControl2.FocusedRow.Properties.Value = Formula

    End Sub

    ''' <summary>
    ''' Builds an in-memory table with gguid and scriptname columns and fills it from so_scriptslua
    ''' rows with scripttype 29 or 49 and eli=0, sorted by name. The user picks one row, and its
    ''' gguid is written into the focused row.
    ''' </summary>
    Public Sub BottoneRigaScriptCarrello(sender As Object, _
                                            e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        Dim sel As New FSceltaSuTabella()
        Dim t As New DataTable
        Dim c As DataColumn
        c = New DataColumn()
        c.Caption = "gguid"
        c.ColumnName = "gguid"
        c.DataType = System.Type.GetType("System.String")
        t.Columns.Add(c)
        c = New DataColumn()
        c.Caption = "scriptname"
        c.ColumnName = "scriptname"
        c.DataType = System.Type.GetType("System.String")
        t.Columns.Add(c)

        ' Aggiunge colonne-----
        If IsNothing(DB.AggiungiColonnaGriglia(NT.Sistema, sel.CTabella1.VistaGriglia, sel.CTabella1,
                              New CDati.CCampo(CDati.TipoCampo.Testo,
                                               "scriptname",
                                               NT.TR("SCRIPTNAME"),
                                               100), False, Errore, False)) Then
            ' If adding the scriptname grid column returns Nothing, the Errore message is shown
            ' and the handler stops before any query runs.
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If

        ' Only the two needed columns are selected, and each row is copied into t, so the grid
        ' binds to a table with the known column types.
        Dim dt As DataTable = NT.Sistema.Tabella("SELECT gguid,scriptname FROM so_scriptslua where " & _
                                                "(scripttype = 29 or scripttype = 49) and eli=0 order by scriptname")
        For Each r As DataRow In dt.Rows
            Dim riga = t.NewRow
            riga("gguid") = r("gguid")
            riga("scriptname") = r("scriptname")
            t.Rows.Add(riga)
        Next

        ' Binding t after the column was added to VistaGriglia means the scriptname column shows
        ' data from t's column of the same name.
        sel.CTabella1.Griglia.DataSource = t
        sel.Text = NT.TR("SCRIPT")

        sel.CTabella1.VisualizzaBottoni = False
        sel.CTabella1.VisualizzaBottoniSettaggi = False
        sel.CTabella1.VistaGriglia.OptionsView.ShowIndicator = False

        sel.CTabella1.DisattivaSelezione = True
        sel.CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = True

        ' SelezioneSingola makes RigaSelezionata a single row, which the code reads after the
        ' dialog closes.
        sel.SelezioneSingola = True

        sel.Width = 400
        sel.Height = 400

        sel.ShowDialog()

        ' Closing with X, or closing with no row selected, leaves the focused row's value
        ' unchanged.
        If sel.ChiusoConX = True Then Exit Sub '--> Esce se si sceglie il tasto chiudi
        If IsNothing(sel.RigaSelezionata) Then Exit Sub
        VGridControl2.FocusedRow.Properties.Value = sel.RigaSelezionata.Item("gguid")
    End Sub

    ''' <summary>
    ''' Picks a field from the variant table named by the first oo_sectable parameter; if that
    ''' parameter is empty, it stops with the SELTABVAR error.
    ''' </summary>
    Public Sub BottoneRigaFiltro(sender As Object, _
                                    e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        Dim box = DirectCast(sender, DevExpress.XtraEditors.ButtonEdit)

        Dim tabellavariante As String = ""
        For Each pm As EditorRow In ParametriModulo
            If pm.Tag = "oo_sectable" Then tabellavariante = pm.Properties.Value : Exit For
        Next
        If tabellavariante = "" Then
            FM.VisualizzaErrore(NT.TR("SELTABVAR"))
            Exit Sub
        End If

        Dim Formula As String = NT.SceltaCampo(tabellavariante, _
                                               NT.Sistema.ElencoCampi(tabellavariante))
        If Formula = "" Then Exit Sub
        VGridControl2.FocusedRow.Properties.Value = Formula

    End Sub

    ''' <summary>
    ''' The table comes from the user_valuetable parameter, and the focused row's caption decides
    ''' which fields are offered. FIELDGGUID offers text fields; FIELDFROM or FIELDTO offer numeric
    ''' fields. Any other caption does nothing.
    ''' </summary>
    Private Sub BottoneCampoGGUIDValoriUtente(sender As Object,
                                              e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        Dim box = DirectCast(sender, DevExpress.XtraEditors.ButtonEdit)

        Dim TabellaValoriUtente As String = ""
        For Each pm As EditorRow In ParametriModulo
            If pm.Tag = "user_valuetable" Then TabellaValoriUtente = pm.Properties.Value : Exit For
        Next
        If TabellaValoriUtente = "" Then
            FM.VisualizzaErrore(NT.TR("SELECTTABLEVALUES"))
            Exit Sub
        End If

        Dim FormulaGGUID As String
        Dim FormulaNum As String

        ' Tipo del campo stringa
        If VGridControl2.FocusedRow.Properties.Caption = NT.TR("FIELDGGUID") Then
            ' Caso gguid
            FormulaGGUID = NT.SceltaCampo(TabellaValoriUtente, _
                                               NT.Sistema.ElencoCampiTesto(TabellaValoriUtente))
            If FormulaGGUID <> "" Then VGridControl2.FocusedRow.Properties.Value = FormulaGGUID
        End If
        ' Or is not short-circuiting, so both caption comparisons are evaluated. The branch runs
        ' when the caption equals either FIELDFROM or FIELDTO.
        If CType(VGridControl2.FocusedRow.Properties.Caption = NT.TR("FIELDFROM"), Boolean) Or _
            VGridControl2.FocusedRow.Properties.Caption = NT.TR("FIELDTO") Then
            ' Caso valori numerici
            FormulaNum = NT.SceltaCampo(TabellaValoriUtente, NT.Sistema.ElencoCampiNumerici(TabellaValoriUtente))
            If FormulaNum <> "" Then VGridControl2.FocusedRow.Properties.Value = FormulaNum

        End If

    End Sub

    ''' <summary>
    ''' Works like the user-values picker, but on the table from oo_rowtablename. FIELDGGUID offers
    ''' text fields and FIELDQTA offers numeric fields.
    ''' </summary>
    Private Sub BottoneRigaCampi(sender As Object,
                                              e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        Dim box = DirectCast(sender, DevExpress.XtraEditors.ButtonEdit)

        Dim Tabella As String = ""
        For Each pm As EditorRow In ParametriModulo
            If pm.Tag = "oo_rowtablename" Then Tabella = pm.Properties.Value : Exit For
        Next
        If Tabella = "" Then
            FM.VisualizzaErrore(NT.TR("SELECTTABARRFORFIELD"))
            Exit Sub
        End If

        Dim FormulaGGUID As String
        Dim FormulaNum As String

        ' Tipo del campo stringa
        If VGridControl2.FocusedRow.Properties.Caption = NT.TR("FIELDGGUID") Then
            ' Caso gguid
            FormulaGGUID = NT.SceltaCampo(Tabella, _
                                               NT.Sistema.ElencoCampiTesto(Tabella))
            If FormulaGGUID <> "" Then VGridControl2.FocusedRow.Properties.Value = FormulaGGUID
        End If
        If VGridControl2.FocusedRow.Properties.Caption = NT.TR("FIELDQTA") Then
            ' Caso valori numerici
            FormulaNum = NT.SceltaCampo(Tabella, NT.Sistema.ElencoCampiNumerici(Tabella))
            If FormulaNum <> "" Then VGridControl2.FocusedRow.Properties.Value = FormulaNum

        End If

    End Sub

#Region "Validazione ORARI"

    ''' <summary>
    ''' Checks each row of the picker's data table in order and stops at the first one that fails,
    ''' setting Validato to False. It never sets Validato to True, so when every row passes, or the
    ''' table is empty, the caller's value stands.
    ''' </summary>
    Sub ValidazioneOrari(Finestra As FSceltaSuTabella)
        '--> Funzione che mi controlla orari ed intervalli in una tabella con i seguenti campi:
        'giorno, da, a

        Dim drT As DataRow
        For Each drT In Finestra.CTabella1.TabellaDati.Rows

            ' An empty giorno fails the row before da and a are looked at.
            If drT("giorno") = "" Then
                FM.VisualizzaErrore(NT.TR("MOSTCOMPILEALLDATA"))
                Finestra.Validato = False
                Exit Sub
            End If

            ' A row fails when either da or a is DBNull, and both failures show the same message.
            If IsDBNull(drT("da")) = True Or IsDBNull(drT("a")) = True Then
                FM.VisualizzaErrore(NT.TR("MOSTCOMPILEALLDATA"))
                Finestra.Validato = False
                Exit Sub
            End If

        Next
    End Sub


#End Region

#End Region

#Region "Dashboard"

    ''' <summary>
    ''' Takes the param text of the current user's most recent dashboard for this module and lets
    ''' the user tick other local users to receive it. Each ticked user gets an UPDATE if a
    ''' dashboard for this module exists, or an INSERT if not.
    ''' </summary>
    Private Sub DuplicaDashBoard(sender As Object, e As System.EventArgs)

        Try

            ' Single quotes are doubled so the name can sit inside a SQL literal; for example,
            ' l'utente becomes l''utente.
            Dim NomeUtenteSql As String = Replace(NT.Sistema.NomeUtente, "'", "''")

            Dim T As DataTable
            ' ORDER BY tid DESC puts the highest tid first, so Rows(0) below is the latest
            ' dashboard.
            T = NT.Sistema.Tabella("SELECT param FROM so_dashboard WHERE [username]='" & NomeUtenteSql & "' " & _
                                   "AND gguidp='" & _RigaModulo("gguid") & "' ORDER BY tid DESC")
            ' With no dashboard to copy, a confirmation is shown and nothing else happens.
            If T.Rows.Count = 0 Then
                FM.VisualizzaConferma(NT.TR("OPERATIONPERFORMED"))
                Exit Sub
            End If

            Dim Param As String = T.Rows(0).Item("param")

            Dim Finestra As New FSceltaSuTabella
            Finestra.Text = NT.TR("USERS")
            Finestra.CTabella1.VisualizzaBottoni = False
            Finestra.CTabella1.VisualizzaBottoniSettaggi = False

            Dim Tab As New DataTable
            Dim Col As DataColumn
            Col = New DataColumn()
            Col.ColumnName = "selezione"
            Col.DataType = System.Type.GetType("System.Int32")
            Tab.Columns.Add(Col)
            Col = New DataColumn()
            Col.ColumnName = "utente"
            Col.DataType = System.Type.GetType("System.String")
            Tab.Columns.Add(Col)

            Finestra.CTabella1.VistaGriglia.Columns.Clear()
            ' The check column is added first and then fixed at 50 pixels wide, so it stays narrow
            ' beside the user column.
            Dim cSel As DevExpress.XtraGrid.Columns.GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, Finestra.CTabella1.VistaGriglia, Finestra.CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "selezione", NT.TR("SEL."), 60, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, False)
            cSel.Width = 50
            cSel.OptionsColumn.FixedWidth = True
            DB.AggiungiColonnaGriglia(NT.Sistema, Finestra.CTabella1.VistaGriglia, Finestra.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "utente", NT.TR("USERS"), 60, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, False)


            Dim Ut As DataTable
            Ut = NT.Sistema.Tabella("SELECT * FROM so_localusers")
            For Each ru As DataRow In Ut.Rows

                ' The current user is left out of the list, so the dashboard is never copied onto
                ' its own owner.
                If ru("username") <> NT.Sistema.NomeUtente Then
                    Dim r As DataRow
                    r = Tab.NewRow
                    ' Every user starts unticked with 0; only rows the user sets to 1 are
                    ' processed after the dialog.
                    r("selezione") = 0
                    r("utente") = ru("username")
                    Tab.Rows.Add(r)
                End If
            Next


            Finestra.CTabella1.TabellaDati = Tab
            Finestra.ShowDialog()
            ' Closing with X copies nothing.
            If Finestra.ChiusoConX = True Then Exit Sub
            Dim tu As DataTable = Finestra.CTabella1.TabellaDati
            For Each rt As DataRow In tu.Rows
                If rt("selezione") = 1 Then
                    ' The target name is escaped the same way as the current user's name before it
                    ' goes into the queries.
                    Dim UtenteSql As String = Replace(rt("utente").ToString, "'", "''")
                    ' Controllo se una dashboard per quel modulo è già presente per l'utente
                    T = NT.Sistema.Tabella("SELECT param FROM so_dashboard WHERE [username]='" & UtenteSql & "' " &
                                           "AND gguidp='" & _RigaModulo("gguid") & "' ORDER BY tid DESC")
                    ' The UPDATE hits every so_dashboard row of that user and module. It sets a
                    ' new tid, stores the current user in ut, and stores the copied param.
                    If T.Rows.Count > 0 Then
                        If Not NT.Sistema.EseguiSQL("UPDATE so_dashboard SET tid=" & NT.NTID() & _
                                                    ",ut='" & NomeUtenteSql & "',[param]='" & _
                                                    NT.CONVAP(Param) & "' WHERE [username]='" & UtenteSql & "' " &
                                                    "AND gguidp='" & _RigaModulo("gguid") & "'", Errore, "278B", False) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Exit Sub
                        End If
                        ' Both sync calls cover all of the target user's so_dashboard rows, not
                        ' only this module's: first as one query, then row by row.
                        DB.SalvaMultiInSyncBox(NT.Sistema, "so_dashboard", "SELECT gguid FROM so_dashboard WHERE " &
                                                "[username]='" & UtenteSql & "'", 0)
                        Dim TabDashboard As DataTable = NT.Sistema.Tabella("SELECT * from so_dashboard WHERE [username]='" & UtenteSql & "'")
                        For Each rd As DataRow In TabDashboard.Rows
                            DB.SalvainSyncBOX(NT.Sistema, "so_dashboard", rd("gguid"), 0)
                        Next
                    Else
                        ' Each column name is appended with a trailing comma, and Mid then removes
                        ' the last comma before the closing parenthesis. The values list below is
                        ' built the same way, so the two lists must keep the same order and count.
                        Dim sql As String = "INSERT INTO so_dashboard ("
                        sql &= "gguid,"
                        sql &= "tid,"
                        sql &= "eli,"
                        sql &= "arc,"
                        sql &= "ut,"
                        sql &= "uta,"
                        sql &= "exp,"
                        sql &= "gguidp,"
                        sql &= "ind,"
                        sql &= "utc,"
                        sql &= "tidc,"
                        sql &= "tap,"
                        sql &= "dsp,"
                        sql &= "dsc,"
                        sql &= "dsq1,"
                        sql &= "dsq2,"
                        sql &= "username,"
                        sql &= "param,"
                        sql = Mid(sql, 1, Len(sql) - 1) & ")"

                        ' The new guid is both the row key and the id later passed to
                        ' SalvainSyncBOX.
                        Dim gg As String = System.Guid.NewGuid.ToString
                        sql &= " VALUES('" & gg & "',"
                        sql &= NT.NTID() & ","
                        sql &= "0,"
                        sql &= "0,"
                        ' ut and utc hold the current user, uta holds IDUtente, and username holds
                        ' the target user.
                        sql &= "'" & NomeUtenteSql & "',"
                        sql &= "'" & NT.Sistema.IDUtente & "',"
                        sql &= "'',"
                        sql &= "'" & _RigaModulo("gguid") & "',"
                        sql &= "0,"
                        sql &= "'" & NomeUtenteSql & "',"
                        ' tidc comes from a second NT.NTID() call, separate from the one used for
                        ' tid.
                        sql &= NT.NTID() & ","
                        sql &= "'',"
                        sql &= "'',"
                        sql &= "'',"
                        sql &= "0,"
                        sql &= "0,"
                        sql &= "'" & UtenteSql & "',"
                        sql &= "'" & NT.CONVAP(Param) & "',"
                        sql = Mid(sql, 1, Len(sql) - 1) & ")"

                        ' A failed write stops the loop. Users already handled keep their new
                        ' dashboards, and later ticked users are skipped; the final sync and
                        ' confirmation are also skipped.
                        If Not NT.Sistema.EseguiSQL(sql, Errore, "282B", False) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Exit Sub
                        End If
                        DB.SalvainSyncBOX(NT.Sistema, "so_dashboard", gg, 0)
                    End If

                End If
            Next

            ' The sync runs once, after all ticked users have been written.
            FM.SincronizzaSilenzioso()
            FM.VisualizzaConferma(NT.TR("OPERATIONPERFORMED"))

        Catch ex As Exception
            ' Any exception ends the handler with its message shown, and rows already written stay
            ' as they are.
            FM.VisualizzaErrore(ex.Message)
            Exit Sub
        End Try

    End Sub

#End Region

End Class
