' Sets up a dialog for editing a table's parameters, built around a vertical property grid. The
' constructor fills the grid rows with default values and translated captions, then hides some
' rows according to the user's privileges and edition. Each hyperlink handler passes one of the
' form's public collections, or the current row Riga, to a sub-dialog and shows it modally. When
' the sub-dialog reports success, the handler rebuilds that collection from the sub-dialog's data
' table. These public lists and JArrays hold the form's state between handlers.
Imports System.ComponentModel
Imports DevExpress.XtraBars
Imports Ionic.Zip
Imports System.Text.RegularExpressions
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.Utils.Drawing
Imports DevExpress.Utils.Paint
Imports DevExpress.XtraEditors.ButtonPanel
Imports DevExpress.XtraEditors.Container
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraGrid
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraVerticalGrid.ViewInfo

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Friend Class FTabella
    Inherits DevExpress.XtraEditors.XtraForm


    Public Sub New()

        ' This call is required by the designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.LookAndFeel.SkinName = SkinFinestra
        For Each RD In DB.TipiTabelle
            RepositoryItemComboBox3.Items.Add(RD(0))
        Next

        Me.row1.Properties.Value = DB.TipiTabelle(0)(0)
        ' row5 gets the translated "IMPOST" text first, because the rows below copy row5's value.
        ' Moving this line after them would leave them empty.
        Me.row5.Properties.Value = NT.TR("IMPOST")
        Me.row6.Properties.Value = Me.row5.Properties.Value
        Me.row7.Properties.Value = Me.row5.Properties.Value
        Me.row8.Properties.Value = Me.row5.Properties.Value
        Me.row9.Properties.Value = True
        Me.row10.Properties.Value = Me.row5.Properties.Value
        Me.row21.Properties.Value = Me.row5.Properties.Value

        ' The row-cell height starts at 25; row30 later starts at 0, while rows 24, 19, 20 and 25
        ' start as empty strings.
        Me.row11.Properties.Value = 25
        Me.row13.Properties.Value = Me.row5.Properties.Value
        Me.row14.Properties.Value = Me.row5.Properties.Value
        Me.row15.Properties.Value = Me.row5.Properties.Value
        Me.row16.Properties.Value = Me.row5.Properties.Value
        Me.row17.Properties.Value = Me.row5.Properties.Value
        Me.row18.Properties.Value = Me.row5.Properties.Value
        Me.row22.Properties.Value = Me.row5.Properties.Value
        Me.row24.Properties.Value = ""
        Me.row28.Properties.Value = Me.row5.Properties.Value
        Me.row19.Properties.Value = ""
        Me.row20.Properties.Value = ""
        Me.row25.Properties.Value = ""
        Me.row30.Properties.Value = 0

        Me.BackColor = NT.ColoreSfondoFinestre
        Me.TableLayoutPanel1.BackColor = NT.ColoreSfondoFinestre
        Me.Text = NT.TR("TABLEPARAMETER")
        ' The confirm button reads "Save" when FM.PaginaOpzioni is set, and "OK" otherwise.
        If Not IsNothing(FM.PaginaOpzioni) Then
            Me.SimpleButton4.Text = NT.TR("SAVE")
        Else
            Me.SimpleButton4.Text = NT.TR("OK")
        End If
        Me.SimpleButton1.Text = NT.TR("GUIDE")

        Me.SimpleButton2.Text = NT.TR("GUIDE")
        ' SimpleButton1 shows only when DistributoreLanveBex is True. SimpleButton2 gets a caption
        ' but always starts hidden.
        Me.SimpleButton1.Visible = DistributoreLanveBex
        Me.SimpleButton2.Visible = False

        Me.category3.Properties.Caption = NT.TR("FEATURES") ' "Caratteristiche"
        Me.row1.Properties.Caption = NT.TR("TYPE") ' "Tipo"
        Me.row5.Properties.Caption = NT.TR("ADDICTIONALTABLE") 'Tabella aggiuntiva"
        Me.row8.Properties.Caption = NT.TR("EXTADDICTIONALTABLE") ' "Tabella aggiuntiva in estrazione"
        Me.row7.Properties.Caption = NT.TR("MATHEXPRESSION") ' "Espressione matematica"
        Me.row9.Properties.Caption = NT.TR("SAVEMATHEXPRESSION") '"Salva espressioni matematiche"
        Me.row10.Properties.Caption = NT.TR("READTRIGGER") '  "Trigger di lettura"
        Me.row21.Properties.Caption = NT.TR("WRITETRIGGER") ' "Trigger di scrittura"
        Me.row12.Properties.Caption = NT.TR("ELIMINATED3")
        Me.category2.Properties.Caption = NT.TR("STYLE") ' "Stile"
        Me.row.Properties.Caption = NT.TR("FIELDTITLE") ' "Campo Titolo"
        Me.row4.Properties.Caption = NT.TR("ACCESSORYTABLE") 'Accessoria"
        Me.row11.Properties.Caption = NT.TR("HEIGHTROWCELL") 'Altezza riga-cella
        Me.row18.Properties.Caption = NT.TR("FORMATRULEGRID") ' Regole di formato griglia"
        Me.row19.Properties.Caption = NT.TR("LINKGUIDE") ' "Link guida"
        Me.row20.Properties.Caption = NT.TR("LINKGUIDEMOBILE") 'Link guida mobile"
        Me.row25.Properties.Caption = NT.TR("FIELDIMAGE") ' "Immagine"
        Me.category.Properties.Caption = NT.TR("CELLMOBILE") ' "Cella mobile"
        Me.row2.Properties.Caption = NT.TR("FIELDSUBTITLE") ' "Campo Sottotitolo"
        Me.row3.Properties.Caption = NT.TR("FIELDSVALUE") ' "Campo Valore"
        Me.row6.Properties.Caption = NT.TR("FIELDSSEARCHORDER") ' "Campi ordinamento ricerca"
        Me.category1.Properties.Caption = NT.TR("FUNCMANAGEMENT") ' "Gestione funzionale"
        Me.row14.Properties.Caption = NT.TR("DUPLICABLEIN") ' "Tabelle in cui è duplicabile"
        Me.row13.Properties.Caption = NT.TR("DOCUMENTSOSPEND") '"Documenti in sospeso"
        Me.row15.Properties.Caption = NT.TR("MODIFIERSMASSIVE") ' "Modificatori massivi"
        Me.row16.Properties.Caption = NT.TR("COMMENTSTABLE") ' "Commenti tabella"
        Me.row17.Properties.Caption = NT.TR("VALUEALLOCATORS") ' "Ripartitori di valore"

        Me.row22.Properties.Caption = NT.TR("STYLENOTIFICATIONS") ' "Stili notifiche"
        Me.row23.Properties.Caption = NT.TR("ACTIVEREMINDER") ' "Promemoria attivabili"
        Me.row27.Properties.Caption = NT.TR("RECDERIV") ' "Ric.Deriv."

        Me.row24.Properties.Caption = NT.TR("GROUP") ' "Gruppo"
        Me.row26.Properties.Caption = NT.TR("STYLETABDOC") ' "Stile doc. tab."

        Me.row28.Properties.Caption = NT.TR("BARSET1")
        Me.row29.Properties.Caption = NT.TR("LISTCOLORROW")
        Me.row30.Properties.Caption = NT.TR("ORDERCOLDETAIL")
        Me.row31.Properties.Caption = NT.TR("PROCESSINGAI")
        Me.row32.Properties.Caption = NT.TR("DESCFORAI")


        ' The insertion order fixes the indexes: TABLE is item 0 and CELL is item 1.
        RepositoryItemComboBox4.Items.Add(NT.TR("TABLE"))
        RepositoryItemComboBox4.Items.Add(NT.TR("CELL"))
        ' Users without SuperU lose the guide-link rows and the group row.
        If NT.SuperU = False Then
            Me.row19.Visible = False
            Me.row20.Visible = False
            Me.row24.Visible = False
        End If

        ' These rows are hidden only when neither the PRO flag nor SuperU is set; either one keeps
        ' them visible.
        If NT.Sistema.VersionePRO = False And NT.SuperU = False Then
            Me.row13.Visible = False
            Me.row23.Visible = False
            Me.row22.Visible = False
            Me.row14.Visible = False

        End If

    End Sub


    Public DaEditor As Boolean = False


    Public TipoTabella As CDati.TipoModulo = CDati.TipoModulo.Nessuno

    Public MODATT As Boolean = False
    Public CreataTabella As Boolean = False
    Public TabellaEliminata As Boolean = False

    Public CodiceBarre_CampoSottoTabella As String = ""
    Public CodiceBarre_CampoRicerca As String = ""
    Public CodiceBarre_CampoQta As String = ""
    Public CodiceBarre_Nuovo As Integer = 0

    Public Property TipoTabellaAttuale As CDati.TipoModulo = CDati.TipoModulo.Nessuno

    Public FiltriMobile As JArray = New JArray


    ''' <summary>
    ''' Holds JValue table names. The extraction handler may add a temporary entry here, but it
    ''' takes that entry out again before showing the dialog.
    ''' </summary>
    Public TabelleAggiuntive As JArray = New JArray
    Public TemplatePromemoria As JArray = New JArray
    Public TabelleDuplicazione As List(Of String) = New List(Of String)
    Public CampiDuplicazioneSpeciali As List(Of Object) = New List(Of Object)
    Public DocumentiInSospeso As List(Of Object) = New List(Of Object)
    Public Modificatori As New List(Of Object)
    Public Commenti As New List(Of Object)
    Public RegoleF As New List(Of Object)
    ''' <summary>
    ''' Each entry is a dictionary with the keys FROM, TO, R and ABBI, built by the extraction
    ''' handler.
    ''' </summary>
    Public Estrazioni As New List(Of Object)
    ''' <summary>
    ''' Each entry is a dictionary with the keys key, sql, ABBI and cond, built by the read-trigger
    ''' handler.
    ''' </summary>
    Public TriggerLettura As New List(Of Object)

    ''' <summary>
    ''' Each entry is a dictionary with only the keys sql and cond, built by the write-trigger
    ''' handler.
    ''' </summary>
    Public TriggerScrittura As New List(Of Object)
    Public Ripartitori As JArray = New JArray

    ''' <summary>
    ''' Opens the write-trigger editor on the current list. Cancelling, or any result where
    ''' TriggerCorretti is not True, leaves the list untouched.
    ''' </summary>
    Private Sub RepositoryItemHyperLinkEdit12_Click(sender As Object, e As EventArgs) Handles RepositoryItemHyperLinkEdit12.Click
        Dim Fc As New FTriggerW
        Fc.Text = NT.TR("WRITETRIGGERFORTABLE") & " " & Riga("tablename")
        Fc.NomeTabellaPadre = NomeTabellaText
        Fc.Trigger = Me.TriggerScrittura
        Fc.ShowDialog()
        ' On success, the list is emptied and rebuilt from every row of the editor's table, so
        ' rows removed in the editor disappear here too.
        If Fc.TriggerCorretti = True Then
            Me.TriggerScrittura.Clear()
            For Each Riga As System.Data.DataRow In Fc.CTabella1.TabellaDati.Rows
                Dim DiztT As New Dictionary(Of String, Object)
                DiztT.Add("sql", Riga("stringasql"))
                ' The condizioni column holds JSON text. It is turned into a list here, so text
                ' that is not a JSON array makes the deserializer throw.
                DiztT.Add("cond", JsonConvert.DeserializeObject(Of List(Of Object))(Riga("condizioni")))

                TriggerScrittura.Add(DiztT)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Works like the write-trigger handler, but each entry also stores the field name under "key"
    ''' and the JSON from abbinamenti under "ABBI".
    ''' </summary>
    Private Sub RepositoryItemHyperLinkEdit5_Click(sender As Object, e As EventArgs) Handles RepositoryItemHyperLinkEdit5.Click
        Dim Fc As New FTrigger
        Fc.Text = NT.TR("READTRIGGERFORTABLE") & " " & Riga("tablename")
        Fc.NomeTabellaPadre = NomeTabellaText
        Fc.Trigger = Me.TriggerLettura
        Fc.ShowDialog()
        If Fc.TriggerCorretti = True Then
            Me.TriggerLettura.Clear()
            For Each Riga As System.Data.DataRow In Fc.CTabella1.TabellaDati.Rows
                Dim DiztT As New Dictionary(Of String, Object)
                DiztT.Add("key", Riga("nomecampo"))
                DiztT.Add("sql", Riga("stringasql"))
                DiztT.Add("ABBI", JsonConvert.DeserializeObject(Of List(Of Object))(Riga("abbinamenti")))
                DiztT.Add("cond", JsonConvert.DeserializeObject(Of List(Of Object))(Riga("condizioni")))

                TriggerLettura.Add(DiztT)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens the extraction editor. For type number 4 it first makes sure the table's rows table is
    ''' among the additional tables.
    ''' </summary>
    Private Sub RepositoryItemHyperLinkEdit4_Click(sender As Object, e As EventArgs) Handles RepositoryItemHyperLinkEdit4.Click
        Dim F As New FEstrazioni
        F.Text = NT.TR("EXTRACTIONSFORTABLE") & " " & Riga("tablename")
        F.RigaTabella = Riga
        Dim NN As DataTable
        Dim aggiunta As JValue = Nothing
        If DB.TipiTabelleTONumero(Me.row1.Properties.Value) = 4 Then
            Dim acc As Boolean = False
            ' The name is lower-cased as a whole. With a suffix S, a table named "Ordini" gives
            ' "ordini" followed by S in lower case.
            Dim ntn As String = LCase(Riga("tablename") & NT.SuffissoRighe)
            ' Existing entries are lower-cased before comparing, so the match ignores case, and
            ' the loop stops at the first match.
            For Each elem As JValue In TabelleAggiuntive
                If LCase(elem.Value) = ntn Then
                    acc = True
                    Exit For
                End If
            Next
            If acc = False Then
                aggiunta = New JValue(ntn)
                TabelleAggiuntive.Add(aggiunta)
            End If
        End If
        F.TabelleAggiuntive = TabelleAggiuntive
        ' The entry is removed only when this call added it (aggiunta is not Nothing). A rows
        ' table that was already in the list stays.
        If DB.TipiTabelleTONumero(Me.row1.Properties.Value) = 4 Then
            If Not IsNothing(aggiunta) Then TabelleAggiuntive.Remove(aggiunta)
        End If
        F.Estrazioni = Estrazioni
        F.ShowDialog()

        ' Cancelling returns here and keeps the previous Estrazioni.
        If F.EstrazioniCorrette = True Then
            NN = F.CTabella1.TabellaDati
        Else
            Return
        End If
        Me.Estrazioni.Clear()
        For Each Riga As System.Data.DataRow In NN.Rows
            ' Rows marked Deleted are skipped, because reading fields of a deleted DataRow throws.
            If Riga.RowState = DataRowState.Deleted Then
                Continue For
            End If
            Dim DiztT As New Dictionary(Of String, Object)
            DiztT.Add("FROM", CStr(Riga("tabellaaggiuntiva")))
            DiztT.Add("TO", CStr(Riga("tabella")))
            ' The cancella value is converted with CInt; a Boolean True in VB would become -1.
            DiztT.Add("R", CInt(Riga("cancella")))
            DiztT.Add("ABBI", JsonConvert.DeserializeObject(Of List(Of Object))(Riga("abbinamenti")))
            Estrazioni.Add(DiztT)
        Next
    End Sub

    Private Sub RepositoryItemHyperLinkEdit3_Click(sender As Object, e As EventArgs) Handles RepositoryItemHyperLinkEdit3.Click


        ' Opens the expression editor on the current row Riga.
        Dim F As New FEspressioni
        F.Text = NT.TR("EXPRESSIONSFORTABLE") + " " + Me.NomeTabellaText
        Dim tipoModuloTabella As CDati.TipoModulo = DB.TipiModuliTONumero(Me.row1.Properties.Value)
        ' Before the dialog opens, the row's param column is rewritten with the dictionary from
        ' PreparaDizionario for the chosen type. This way the editor sees the current settings.
        Me.Riga("param") = JsonConvert.SerializeObject(PreparaDizionario(tipoModuloTabella))
        F.RigaTabella = Riga
        F.ShowDialog()
        ' The grid's data source is read as a DataTable only on success, and deleted rows are
        ' skipped for the same reason as in the extraction handler.
        If F.EspressioniCorrette = True Then
            Dim expres As New List(Of Object)
            Dim NN As DataTable = F.CTabella1.Griglia.DataSource

            For Each RN As DataRow In NN.Rows
                If RN.RowState = DataRowState.Deleted Then
                    Continue For
                End If
                Dim d As New Dictionary(Of String, String)
                ' Both the field name and the expression are lower-cased. A row with "Totale" and
                ' "A*B" is stored as key "totale" and exp "a*b".
                d.Add("key", LCase(RN("nomecampo")))
                d.Add("exp", LCase(RN("valori")))
                expres.Add(d)
            Next
            ' NN is set only on success, together with expressions. The expressions column
            ' receives a JSON array such as [{"key":"totale","exp":"a*b"}].
            Riga("NN") = True
            Riga.Item("expressions") = JsonConvert.SerializeObject(expres)
        End If
    End Sub

End Class
