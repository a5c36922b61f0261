' Handlers on the table settings form that open child dialogs for comments, formatting rules,
' value splitters, reminder templates and barcode settings, then copy the dialog's results back
' into this form's own collections and fields. The list dialogs follow one pattern: they receive
' the current collection and NomeTabellaText, are shown modally, and only when the dialog reports
' success is the collection cleared and rebuilt from the rows of its CTabella1.TabellaDati. The
' barcode dialog is built row by row and calls BottoneTesto so the user can pick a search field
' from the linked sub-table. The two buttons at the end either follow the "ptable" link or delete
' the table and refresh the cached table lists.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Friend Class FTabella
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' When StatoCommenti is false the existing Commenti entries are left untouched. Otherwise
    ''' every grid row becomes a dictionary with DESC, TAB and ABBI keys.
    ''' </summary>
    Private Sub RepositoryItemHyperLinkEdit9_Click(sender As Object, e As EventArgs) Handles RepositoryItemHyperLinkEdit9.Click
        Dim f As New FCommentiDOC
        f.Text = NT.TR("COMMENTSTABLEFORTAB") + " " & Riga("tablename")
        f.tablenamePadre = NomeTabellaText
        f.Commenti = Commenti
        f.ShowDialog()
        If f.StatoCommenti Then
            Commenti.Clear()
            For Each R As DataRow In f.CTabella1.TabellaDati.Rows
                Dim el As New Dictionary(Of String, Object)
                el.Add("DESC", R("descrizione"))
                el.Add("TAB", R("tabella"))
                ' The abbinamenti column holds JSON array text, so ABBI is stored as a parsed list
                ' rather than a string. Invalid JSON makes DeserializeObject throw after Commenti
                ' has already been cleared.
                el.Add("ABBI", JsonConvert.DeserializeObject(Of List(Of Object))(R("abbinamenti")))
                Commenti.Add(el)
            Next
        End If
    End Sub
    Private Sub RepositoryItemHyperLinkEdit11_Click(sender As Object, e As EventArgs) Handles RepositoryItemHyperLinkEdit11.Click
        Dim f As New FRegoleFormattazione
        f.NomeTabellaPadre = NomeTabellaText
        f.RegoleF = RegoleF
        f.ShowDialog()
        If f.RegoleCorrette Then
            RegoleF.Clear()
            For Each R As DataRow In f.CTabella1.TabellaDati.Rows
                Dim el As New Dictionary(Of String, Object)
                el.Add("COL1", R("colonna1"))
                el.Add("COL2", R("colonna2"))
                Dim reg As Integer = 0
                ' The grid shows localized rule names, so they are matched against NT.TR
                ' translations to get codes 0 to 9. For example, the translated EQUAL text gives
                ' 1. Text that matches none of them leaves reg at 0, the same code as NOTHINGB.
                Select Case R("regola")
                    Case NT.TR("NOTHINGB")
                        reg = 0
                    Case NT.TR("EQUAL")
                        reg = 1
                    Case NT.TR("NOTEQUAL")
                        reg = 2
                    Case NT.TR("MIN")
                        reg = 3
                    Case NT.TR("MINEQUAL")
                        reg = 4
                    Case NT.TR("MAX")
                        reg = 5
                    Case NT.TR("MAXEQUAL")
                        reg = 6
                    Case NT.TR("BETWEEN")
                        reg = 7
                    Case NT.TR("NOTBETWEEN")
                        reg = 8
                    Case NT.TR("CONTAIN")
                        reg = 9
                End Select
                el.Add("REG", reg)
                ' Both values must convert to Single, and an empty cell makes CSng throw. Both are
                ' stored even when the rule uses only one of them.
                el.Add("VAL1", CSng(R("valore1")))
                el.Add("VAL2", CSng(R("valore2")))
                Dim st As Integer = 0
                ' Style works the same way as the rule: normal is 0, bold 1 and italic 2, and text
                ' that matches none of them falls back to 0.
                Select Case R("stile")
                    Case NT.TR("FONTNORMAL")
                        st = 0
                    Case NT.TR("FONTBOLD")
                        st = 1
                    Case NT.TR("FONTITALIC")
                        st = 2
                End Select
                el.Add("ST", st)
                el.Add("CR1", R("colore1"))
                el.Add("CR2", R("colore2"))
                RegoleF.Add(el)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Runs when the dialog's text-button row is pressed. It reads the chosen SOTTOTABELLA field,
    ''' finds that field's so_fields row for the current table, takes the sub-table name from the
    ''' "ntab" key of its param JSON, and lists the sub-table's fields so the choice can be written
    ''' into CAMPOLETTO.
    ''' </summary>
    Private Sub BottoneTesto(FormGriglia As FSceltaSuVGriglia)
        Dim campoSottoTabella As String
        campoSottoTabella = FormGriglia.Valore("SOTTOTABELLA")
        If campoSottoTabella <> "" Then
            campoSottoTabella = NT.NPAR(campoSottoTabella)
            Dim tabellaProp As DataTable
            ' Single quotes are doubled so names containing an apostrophe stay inside the SQL
            ' string literals.
            tabellaProp = NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" + Replace(NomeTabellaText, "'", "''") + "' and fieldname='" + Replace(campoSottoTabella, "'", "''") + "'")
            If tabellaProp.Rows.Count > 0 Then
                Dim DiziProprieta As Dictionary(Of String, Object)
                ' Only the first matching row is used. Its param must be a JSON object holding an
                ' "ntab" key, or the dictionary lookup throws.
                DiziProprieta = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(tabellaProp.Rows(0)("param"))
                Dim NomeTabellaOsservata As String = DiziProprieta("ntab")
                If NomeTabellaOsservata <> "" Then
                    Dim TabellaSotto As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, NomeTabellaOsservata)
                    If IsNothing(TabellaSotto) Then
                        FM.VisualizzaErrore(NT.TR("IMPOSREADDATATABLE") + " " + NomeTabellaOsservata)
                        Exit Sub
                    End If

                    Dim Lista As New List(Of CDati.CCampo)
                    ' The empty Nessuno entry comes first, so the user can choose no field and
                    ' clear CAMPOLETTO.
                    Lista.Add(New CDati.CCampo(CDati.TipoCampo.Nessuno, "", "", 100))
                    For Each NC As String In TabellaSotto.ListaCampi
                        Select Case TabellaSotto.Campi(NC).TipoCampo
                            ' Only fields of these types are offered. Any type not in this list is
                            ' skipped.
                            Case CDati.TipoCampo.Testo, CDati.TipoCampo.Nota, CDati.TipoCampo.Immagine, CDati.TipoCampo.Separatore, CDati.TipoCampo.Elenco, CDati.TipoCampo.Email, CDati.TipoCampo.ContatoreGlobale, CDati.TipoCampo.SottoTabella, CDati.TipoCampo.StatoDocumento, CDati.TipoCampo.Albero, CDati.TipoCampo.PosizioneGeografica, CDati.TipoCampo.Link, CDati.TipoCampo.Telefono, CDati.TipoCampo.ElencoStati, CDati.TipoCampo.File, CDati.TipoCampo.RipartitoreValore, CDati.TipoCampo.Firma, CDati.TipoCampo.Html
                                Lista.Add(TabellaSotto.Campi(NC))
                        End Select
                    Next

                    Dim campoScelto As String
                    campoScelto = NT.SceltaCampo(NomeTabellaOsservata, Lista)
                    ' Brackets are added only to a non-empty name that doesn't already start with
                    ' "[". For example, code becomes [code], [code] stays as it is, and an empty
                    ' choice stays empty.
                    If Mid(campoScelto, 1, 1) <> "[" And campoScelto <> "" Then
                        campoScelto = "[" + campoScelto + "]"
                    End If
                    FormGriglia.Valore("CAMPOLETTO") = campoScelto
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the barcode settings. The hidden TABELLA row is fixed to this table and acts as the
    ''' parent of the other rows, so their field lists come from this table. The four values are
    ''' loaded from the CodiceBarre_ fields before the dialog opens.
    ''' </summary>
    Private Sub RepositoryItemHyperLinkEdit14_Click(sender As Object, e As EventArgs) Handles RepositoryItemHyperLinkEdit14.Click
        Dim f As New FSceltaSuVGriglia
        f.Text = NT.TR("BARSET2")
        f.NomeTabella = NomeTabellaText
        ' The handler is attached before ShowDialog because the text button is pressed during the
        ' modal session.
        AddHandler f.BottoneTesto, AddressOf BottoneTesto
        f.AggiungiRiga(NT.TR("TABLE"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
        With f.RigaEditor("TABELLA")
            .Properties.Value = NomeTabellaText
            .Visible = False
        End With
        f.AggiungiRiga(NT.TR("BARSET3"), "SOTTOTABELLA", FSceltaSuVGriglia.TipoRiga.CampiSottoTabella, f.RigaEditor("TABELLA"))
        f.AggiungiRiga(NT.TR("BARSET4"), "CAMPOLETTO", FSceltaSuVGriglia.TipoRiga.TestoBottone, f.RigaEditor("TABELLA"))
        f.AggiungiRiga(NT.TR("BARSET5"), "CAMPOQTA", FSceltaSuVGriglia.TipoRiga.CampiNumero, f.RigaEditor("TABELLA"))
        f.AggiungiRiga(NT.TR("BARSET6"), "CAMPONUOVO", FSceltaSuVGriglia.TipoRiga.Check, f.RigaEditor("TABELLA"))
        f.Height = 250

        f.Valore("SOTTOTABELLA") = CodiceBarre_CampoSottoTabella
        f.Valore("CAMPOLETTO") = CodiceBarre_CampoRicerca
        f.Valore("CAMPOQTA") = CodiceBarre_CampoQta
        f.Valore("CAMPONUOVO") = CodiceBarre_Nuovo

        f.ShowDialog()

        ' Closing with X discards every edit. Any other close copies all four values back.
        If Not f.ChiusoConX Then
            CodiceBarre_CampoSottoTabella = f.Valore("SOTTOTABELLA")
            CodiceBarre_CampoRicerca = f.Valore("CAMPOLETTO")
            CodiceBarre_CampoQta = f.Valore("CAMPOQTA")
            CodiceBarre_Nuovo = f.Valore("CAMPONUOVO")
        End If
    End Sub

    ''' <summary>
    ''' Each splitter becomes a JObject. DES holds the description and DAT holds the JSON object
    ''' parsed from the imposta column.
    ''' </summary>
    Private Sub RepositoryItemHyperLinkEdit10_Click(sender As Object, e As EventArgs) Handles RepositoryItemHyperLinkEdit10.Click
        Dim f As New FRipartitori
        f.NomeTabellaPadre = NomeTabellaText
        f.Ripartitori = Ripartitori
        f.ShowDialog()
        If f.RipartitoriCorretti Then
            Ripartitori.Clear()
            For Each R As DataRow In f.CTabella1.TabellaDati.Rows
                Dim el As New JObject
                el.Add("DES", CStr(R("descrizione")))
                ' The imposta text must be a JSON object, not an array, for DeserializeObject(Of
                ' JObject) to succeed.
                el.Add("DAT", JsonConvert.DeserializeObject(Of JObject)(R("imposta")))
                Ripartitori.Add(el)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reminder templates are rebuilt only when PromemoriaCorretti is true. CStr on a DBNull cell
    ''' throws, so each of the four columns needs a value.
    ''' </summary>
    Private Sub RepositoryItemHyperLinkEdit13_Click(sender As Object, e As EventArgs) Handles RepositoryItemHyperLinkEdit13.Click
        Dim f As New FEditorPromemoria
        f.TemplatePromemoria = TemplatePromemoria
        f.NomeTabella = NomeTabellaText
        f.ShowDialog()
        If f.PromemoriaCorretti Then
            TemplatePromemoria.Clear()
            For Each R As DataRow In f.CTabella1.TabellaDati.Rows
                Dim el As New JObject
                el.Add("DES", CStr(R("descrizione")))
                el.Add("CDATA", CStr(R("campodata")))
                el.Add("CTITLE", CStr(R("titolo")))
                el.Add("CDESC", CStr(R("descrizionep")))
                TemplatePromemoria.Add(el)
            Next
        End If
    End Sub
    ''' <summary>
    ''' The button's caption picks the action: any caption other than the translated DELETE text
    ''' follows the "ptable" link, and the DELETE caption removes the table.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        If SimpleButton1.Text <> NT.TR("DELETE") Then
            If Not NT.LinkRedirect("ptable", Errore) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
        Else
            If Not DB.PreEliminaTabella(NT.Sistema, Riga, Errore) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
            ' After the delete, the options page list (if it exists) and the base table cache are
            ' reloaded, then a sync runs. TabellaEliminata is set before Close so code that reads
            ' it once the form closes knows the table is gone.
            If Not IsNothing(FM.PaginaOpzioni) Then FM.PaginaOpzioni.CEditorTabelle1.CaricaTabelle(Errore)
            DB.CaricaTabelleBase(NT.Sistema, Errore)
            FM.SincronizzaSilenzioso()
            TabellaEliminata = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Follows the same "ptable" link as the first branch of SimpleButton1 and shows the error if
    ''' the redirect fails.
    ''' </summary>
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        If Not NT.LinkRedirect("ptable", Errore) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If
    End Sub
End Class
