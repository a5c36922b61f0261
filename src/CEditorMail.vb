''' <summary>
''' Edits the so_mails records in a grid. CaricaMail fills the grid once with the rows whose eli is
''' 0 and adds two columns that exist only in the DataTable. The grid buttons add or remove rows,
''' and Salva writes each flagged row back through SalvaRiga, then deletes the keys of removed rows.
''' The NN column marks a row as changed, and MODATT reports unsaved work from those flags or from
''' CTabella1.MODATT. AggiornaCategorieUtenti re-derives the category text and the check-list items
''' from MMain.NT.Sistema.CategorieUtenti, and the tedita link opens FEditorMail on the focused row.
''' </summary>
Friend Class CEditorMail : Inherits UserControl : Implements IOpzioni

    ''' <summary>
    ''' Cleared only after CaricaMail loads successfully. Because the field is public, setting it
    ''' back to True makes the next CaricaMail call reload from the database.
    ''' </summary>
    Public PrimoCaricamento As Boolean = True
    Private RigaAttuale As DataRow = Nothing

    ''' <summary>
    ''' Round-trips each row through the numeric displayable value: text to number, rebuild the
    ''' editor items, then number back to text. Rows whose text changes are flagged NN so that the
    ''' next Salva writes them. Returns False with code E204 if any step throws.
    ''' </summary>
    Public Function AggiornaCategorieUtenti(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        ' Closing and posting the editor pushes any cell being edited into the DataTable, so the
        ' first loop reads the latest tvisualizzabile text.
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()

        Try
            ' EndDataUpdate is called on both the success path and the Catch path, so the grid is
            ' never left in update mode.
            CTabella1.VistaGriglia.BeginDataUpdate()

            For Each Riga As DataRow In CTabella1.TabellaDati.Rows
                Riga("displayable") = MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, Riga("tvisualizzabile"))
            Next

            For Each Repository As Object In CTabella1.VistaGriglia.GridControl.RepositoryItems
                If (TypeOf Repository Is DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit) Then
                    Dim rep As DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit = CType(Repository, DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit)
                    ' Only the checked combo editor tagged ##categorieutenti## gets its items
                    ' replaced; other checked combo editors keep theirs.
                    If rep.Tag = "##categorieutenti##" Then
                        rep.Items.Clear()
                        For Each cat As CDati.DatCategoriaBitWise In MMain.NT.Sistema.CategorieUtenti
                            rep.Items.Add(cat.NomeCategoria)
                        Next
                    End If
                End If
            Next

            For Each Riga As DataRow In CTabella1.TabellaDati.Rows
                Dim NuovoValore As String = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Riga("displayable"))
                ' Rows whose regenerated text equals the current text are left unflagged, so Salva
                ' does not rewrite them.
                If NuovoValore <> Riga("tvisualizzabile") Then
                    Riga("tvisualizzabile") = NuovoValore
                    Riga("NN") = True
                End If
            Next

            CTabella1.VistaGriglia.EndDataUpdate()

        Catch Ex As Exception
            CTabella1.VistaGriglia.EndDataUpdate()
            errore.CodiceErrore = "E204"
            errore.MessaggioErrore = Ex.Message
            Return False
        End Try

        Return True
    End Function


#Region " Proprieta' di IOpzioni "

    ''' <summary>
    ''' Rows removed with Rows.Remove no longer appear in Rows, so deletions count only through
    ''' CTabella1.MODATT, which the ELIMINA button sets.
    ''' </summary>
    Public ReadOnly Property MODATT() As Boolean Implements Zenrerex.IOpzioni.MODATT
        Get

            For Each Riga As DataRow In CTabella1.TabellaDati.Rows
                If Riga("NN") = True Then Return True
            Next

            If CTabella1.MODATT Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

#End Region

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

        CTabella1.VisualizzaBottoniSettaggi = False
        ' Column moving, resizing, filtering and sorting are switched off, so the grid keeps the
        ' ind order of the loaded query. CaricaMail later turns the settings buttons back on.
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False

        Me.BackColor = MMain.NT.ColoreSfondo
        CTabella1.Sfondo = MMain.NT.ColoreSfondo

    End Sub

    ''' <summary>
    ''' Works in two phases: an INSERT when the row has no stored key, then a full UPDATE of every
    ''' mapped column when NN is set. Returns False on the first failure and leaves errore filled
    ''' in, either by EseguiSQL or with code E324.
    ''' </summary>
    Public Function SalvaRiga(ByVal Riga As DataRow, ByVal errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ' A gguid that is empty or exactly six characters long counts as not yet stored. Such
            ' a row gets a new Guid inserted together with its ind, and NN is forced True so the
            ' UPDATE below fills in the remaining columns.
            If Riga("gguid") = "" Or Len(Riga("gguid")) = 6 Then
                Riga("NN") = True
                Dim gguid As String = System.Guid.NewGuid.ToString()
                If Not MMain.NT.Sistema.EseguiSQL("INSERT INTO so_mails(gguid,ind,utc,tidc) VALUES ('" & gguid & "'," & Riga("ind") & ",'" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "'," & MMain.NT.NTID() & ")", errore, "273") Then Return False
                ' The new key must be in the row before the UPDATE, because its WHERE clause
                ' matches on gguid.
                Riga("gguid") = gguid
            End If
            If Riga("NN") = True Then
                Dim Aggiornamento As String = "UPDATE so_mails SET tid=" & MMain.NT.NTID() & ","
                Aggiornamento &= "eli=" & Riga("eli").ToString & ","
                Aggiornamento &= "arc=" & Riga("arc").ToString & ","
                Aggiornamento &= "ind=" & Riga("ind").ToString & ","
                Aggiornamento &= "ut='" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "',"
                Aggiornamento &= "uta='" & MMain.NT.CONVAP(Riga("uta").ToString) & "',"
                Aggiornamento &= "gguidp='" & MMain.NT.CONVAP(Riga("gguidp").ToString) & "',"
                Aggiornamento &= "tap='" & MMain.NT.CONVAP(Riga("tap").ToString) & "',"
                Aggiornamento &= "dsp='" & MMain.NT.CONVAP(Riga("dsp").ToString) & "',"
                Aggiornamento &= "dsc='" & MMain.NT.CONVAP(Riga("dsc").ToString) & "',"
                Aggiornamento &= "dsq1=" & Riga("dsq1").ToString & ","
                Aggiornamento &= "dsq2=" & Riga("dsq2").ToString & ","
                Aggiornamento &= "exp='" & MMain.NT.CONVAP(Riga("exp").ToString) & "',"
                Aggiornamento &= "tablename='" & MMain.NT.CONVAP(Riga("tablename")) & "',"
                Aggiornamento &= "mailname='" & MMain.NT.CONVAP(Riga("mailname")) & "',"
                ' The stored value is derived from the tvisualizzabile text, not from the row's
                ' displayable column, so what the grid shows decides what is saved.
                Aggiornamento &= "displayable=" & MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, Riga("tvisualizzabile")) & ","
                Aggiornamento &= "mailwindows='" & MMain.NT.CONVAP(Riga("mailwindows")) & "',"
                Aggiornamento &= "mailmobile='" & MMain.NT.CONVAP(Riga("mailmobile")) & "' WHERE gguid='" & Riga("gguid") & "'"
                If Not MMain.NT.Sistema.EseguiSQL(Aggiornamento, errore, "274") Then Return False
                ' NN is cleared only after the UPDATE succeeds. A failed row stays flagged and is
                ' written again on the next Salva.
                Riga("NN") = False
            End If
        Catch Ex As Exception
            errore.CodiceErrore = "E324"
            errore.MessaggioErrore = Ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Saves the rows in table order and stops at the first failure. Rows saved before the failure
    ''' stay saved, while RigheEliminate and the MODATT flag are cleared only when every step
    ''' succeeds.
    ''' </summary>
    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean Implements IOpzioni.Salva
        errore.Reset()
        Try
            CTabella1.VistaGriglia.CloseEditor()
            CTabella1.VistaGriglia.PostEditor()
            Dim Tabella As DataTable = CTabella1.TabellaDati
            For Each Riga As DataRow In Tabella.Rows
                If Not SalvaRiga(Riga, errore) Then Return False
            Next
            For Each Eliminata As String In RigheEliminate
                ' Empty or six-character keys follow the same never-inserted rule as SalvaRiga, so
                ' there is no database row to delete.
                If Eliminata <> "" And Len(Eliminata) <> 6 Then
                    If Not MMain.DB.EliminaDefinitivamenteLight(MMain.NT.Sistema, "so_mails", Eliminata, errore) Then Return False
                End If
            Next
            RigheEliminate.Clear()
            Me.CTabella1.MODATT = False
        Catch Ex As Exception
            errore.CodiceErrore = "E325"
            errore.MessaggioErrore = Ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Holds the gguid of each row removed from the grid since the last successful Salva.
    ''' </summary>
    Private RigheEliminate As New List(Of String)
    Private Sub CTabella1_EventoBottonePremuto(ByVal sender As Object, ByVal e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, ByVal Verbo As String) Handles CTabella1.EventoBottonePremuto
        Select Case Verbo
            ' If the table choice comes back empty, the method exits before any row or flag is
            ' changed.
            Case "AGGIUNGI"
                Dim Tabella As String = MMain.NT.SceltaTabella(MMain.NT.TR("TABLE"))
                If Tabella = "" Then Exit Sub
                Dim tab As DataTable = CType(CTabella1.Griglia.DataSource, DataTable)
                Dim Riga As DataRow = MMain.DB.AggiungiRigaVuota(MMain.NT.Sistema, tab, MMain.Errore)
                If IsNothing(Riga) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore) : Exit Sub
                CTabella1.VistaGriglia.BeginDataUpdate()
                Riga("mailname") = MMain.NT.TR("NEWMAILTEMPLATE")
                Riga("tablename") = Tabella
                Riga("tedita") = MMain.NT.TR("EDIT1")
                Riga("NN") = True
                Riga("mailwindows") = "{}"
                Riga("mailmobile") = "{}"
                ' The new ind is one above the largest ind among rows not marked Deleted. For
                ' example, existing values 1, 4 and 2 give 5.
                Dim MaxInd As Integer = 0
                For Each RigaOr As DataRow In tab.Rows
                    If RigaOr.RowState <> DataRowState.Deleted Then
                        If RigaOr("ind") > MaxInd Then MaxInd = RigaOr("ind")
                    End If
                Next
                Riga("ind") = MaxInd + 1
                CTabella1.MODATT = True
                CTabella1.VistaGriglia.EndDataUpdate()
            ' Rows.Remove detaches the row rather than marking it Deleted, so SalvaRiga never sees
            ' it. Its key is queued here for Salva to delete.
            Case "ELIMINA"
                CTabella1.VistaGriglia.BeginDataUpdate()
                Dim Tabella As DataTable = CTabella1.TabellaDati
                Dim Riga As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
                ' EndDataUpdate runs before the early exit so the BeginDataUpdate above stays
                ' paired.
                If IsNothing(Riga) Then CTabella1.VistaGriglia.EndDataUpdate() : Exit Sub
                RigheEliminate.Add(Riga("gguid"))
                Tabella.Rows.Remove(Riga)
                CTabella1.VistaGriglia.EndDataUpdate()
                CTabella1.MODATT = True
        End Select

    End Sub

    ''' <summary>
    ''' Builds the grid columns and loads so_mails into CTabella1.TabellaDati. Returns False with
    ''' errore set if a column cannot be added or the load throws (code E326).
    ''' </summary>
    Public Function CaricaMail(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        ' Only the first successful call loads data. Later calls return True without reloading, so unsaved
        ' grid edits are kept.
        If Not PrimoCaricamento Then
            Return True
        End If

        Try
            ' Columns are built only when the grid has none or has no table, so the button setup,
            ' the columns and the Click handler are not added twice.
            If CTabella1.VistaGriglia.Columns.Count = 0 Or IsNothing(CTabella1.TabellaDati) Then
                CTabella1.VistaGriglia.Columns.Clear()
                CTabella1.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = True
                CTabella1.VisualizzaBottone(CTabella.TipoBottone.Elimina) = True
                CTabella1.VisualizzaBottone(CTabella.TipoBottone.Giu) = False
                CTabella1.VisualizzaBottone(CTabella.TipoBottone.Su) = False
                CTabella1.SelezioneMultipla = False
                CTabella1.VisualizzaBottoniSettaggi = True
                CTabella1.VisualizzaBottoneTabella = False
                CTabella1.VisualizzaBottoneGuida = True
                Dim col As DevExpress.XtraGrid.Columns.GridColumn

                col = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "mailname", MMain.NT.TR("MAILNAME"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore)
                If IsNothing(col) Then Return False

                col = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tablename", MMain.NT.TR("TABLE"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreDisattivatoCampo), False, errore)
                If IsNothing(col) Then Return False
                col.ToolTip = ""

                col = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.CategorieUtenti, "tvisualizzabile", MMain.NT.TR("DISPLAYABLE"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore)
                If IsNothing(col) Then Return False
                col.OptionsColumn.FixedWidth = True
                col.ToolTip = ""

                col = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tedita", MMain.NT.TR("EDIT1"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore)
                If IsNothing(col) Then Return False
                col.OptionsColumn.FixedWidth = True
                col.ToolTip = ""

                ' Clicking a cell in the tedita column calls PremutoImpostazione, which opens the
                ' editor window for the focused row.
                Dim RepositoryNuovoEdit As New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
                AddHandler RepositoryNuovoEdit.Click, AddressOf PremutoImpostazione
                CTabella1.VistaGriglia.GridControl.RepositoryItems.Add(RepositoryNuovoEdit)
                CType(col, DevExpress.XtraGrid.Columns.GridColumn).ColumnEdit = RepositoryNuovoEdit

            End If

            ' Ordering by ind makes the grid match the ind order that AGGIUNGI extends with max
            ' plus one.
            Dim Tabella As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_mails WHERE eli=0 ORDER BY ind")
            Dim NuovaColonna As DataColumn
            ' tvisualizzabile and tedita exist only in this DataTable. SalvaRiga turns
            ' tvisualizzabile back into displayable and never writes tedita.
            NuovaColonna = New DataColumn
            NuovaColonna.ColumnName = "tvisualizzabile"
            NuovaColonna.DataType = Type.GetType("System.String")
            Tabella.Columns.Add(NuovaColonna)
            NuovaColonna = New DataColumn
            NuovaColonna.ColumnName = "tedita"
            NuovaColonna.DataType = Type.GetType("System.String")
            Tabella.Columns.Add(NuovaColonna)

            For Each Riga As DataRow In Tabella.Rows
                If Riga.RowState <> DataRowState.Deleted Then
                    Riga("tvisualizzabile") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Riga("displayable"))
                    Riga("tedita") = MMain.NT.TR("EDIT1")
                End If
            Next

            CTabella1.TabellaDati = Tabella
            ' Cleared only after TabellaDati is assigned, so a call that throws leaves it True and
            ' the next call retries the load.
            PrimoCaricamento = False
        Catch Ex As Exception
            errore.CodiceErrore = "E326"
            errore.MessaggioErrore = Ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Hands the new window this control and the focused row, then shows it without waiting, so the
    ''' grid stays usable while it is open.
    ''' </summary>
    Private Sub PremutoImpostazione(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim NuovaFinestra As New FEditorMail
        NuovaFinestra.CEditor = Me
        NuovaFinestra.Riga = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        NuovaFinestra.Show()
    End Sub

    Private Sub CTabella1_PremutoGuida(ByVal sender As Object) Handles CTabella1.PremutoGuida
        ' If the link redirect fails, the message stored in MMain.Errore is shown to the user.
        If Not MMain.NT.LinkRedirect("mmail", MMain.Errore) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End If
    End Sub
End Class
