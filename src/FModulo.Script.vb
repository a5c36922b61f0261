' Lets the user edit three module scripts and a list of working hours, and localizes the form when
' it is built. The three script handlers share one pattern: they decrypt the stored script, open
' it in the LUA editor with a set of exposed objects, and re-encrypt the result. The working-hours
' handler loads the Orari JSON array into a grid and, after confirmation, rebuilds the array from
' the edited rows. Scripts and hours are kept only in this form's fields.
Imports System.Windows.Forms
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraVerticalGrid.Rows
Imports Newtonsoft.Json.Linq

Partial Friend Class FModulo
    Inherits DevExpress.XtraEditors.XtraForm

    Public MODATT As Boolean = False

    Dim ParametriModulo As New List(Of EditorRow)
    Dim Alberi As New List(Of Object())
    Dim Raggruppamenti As New Dictionary(Of String, String)
    Dim Abbinamenti As New List(Of Object)
    Dim DocumentiGalleria As New List(Of Object)
    Dim SottoAbbinamenti As New List(Of Object)
    ''' <summary>
    ''' The three script fields hold encrypted text, and each is decrypted only while it is being
    ''' edited.
    ''' </summary>
    Dim ScriptCarrello As String = ""
    Dim ScriptQta As String = ""
    Dim ScriptWeb As String = ""

    Dim ElencoCampiAzioni As New List(Of Object())

    Private TipoModuloAttuale As CDati.TipoModulo = CDati.TipoModulo.Nessuno

    ''' <summary>
    ''' Each entry is an object with a numeric DAY plus FROM and TO time strings, in the shape
    ''' written back by PremutoOrariLavoro.
    ''' </summary>
    Dim Orari As JArray = New JArray

    ''' <summary>
    ''' Opens the quantity script as an AzioneScheda script that exposes both carttable and
    ''' cartaction to the editor.
    ''' </summary>
    Private Sub PremutoScriptQta(sender As Object, e As EventArgs)
        Dim Fed As New FEditorScriptLUA
        Dim ScT As String = MMain.NT.DECRIPTA(ScriptQta, "")
        Fed.ScriptPartenza = ScT
        Fed.SimpleButton3.Enabled = False
        Fed.SimpleButton3.Appearance.BackColor = Color.Gray
        Fed.SimpleButton3.Visible = False
        Fed.SimpleButton2.Text = MMain.NT.TR("UPDATE")
        Fed.Label1.Text = MMain.NT.TR("SCRIPT") & " - " & MMain.NT.TR("QTA")
        Fed.AggiungiOggetto("carttable")
        Fed.AggiungiOggetto("cartaction")
        Dim Script As CLUA.CScriptLUA = MMain.LUA.GeneraScript("xxx", "", CPocketSell.TipoScript.AzioneScheda, MMain.Errore)
        Fed.CaricaOggetti(Script)
        Fed.ShowDialog()
        ' Only text that differs from the decrypted original is re-encrypted, so an unchanged
        ' script keeps its stored ciphertext.
        If Fed.ScriptSalvato <> ScT Then
            ScriptQta = MMain.NT.CRIPTA(Fed.ScriptSalvato, "")
        End If
    End Sub
    ''' <summary>
    ''' Opens the web script as an AzioneProgramma script, with no extra objects added.
    ''' </summary>
    Private Sub PremutoScriptWeb(sender As Object, e As EventArgs)
        Dim Fed As New FEditorScriptLUA
        Dim ScT As String = MMain.NT.DECRIPTA(ScriptWeb, "")
        Fed.ScriptPartenza = ScT
        Fed.SimpleButton3.Enabled = False
        Fed.SimpleButton3.Appearance.BackColor = Color.Gray
        Fed.SimpleButton3.Visible = False
        Fed.SimpleButton2.Text = MMain.NT.TR("UPDATE")
        Fed.Label1.Text = MMain.NT.TR("SCRIPT") & " - " & MMain.NT.TR("WEB")
        Dim Script As CLUA.CScriptLUA = MMain.LUA.GeneraScript("xxx", "", CPocketSell.TipoScript.AzioneProgramma, MMain.Errore)
        Fed.CaricaOggetti(Script)
        Fed.ShowDialog()
        If Fed.ScriptSalvato <> ScT Then
            ScriptWeb = MMain.NT.CRIPTA(Fed.ScriptSalvato, "")
        End If
    End Sub
    ''' <summary>
    ''' Opens the cart script as an AzioneScheda script that exposes only carttable.
    ''' </summary>
    Private Sub PremutoScriptCarrello(sender As Object, e As EventArgs)
        Dim Fed As New FEditorScriptLUA
        Dim ScT As String = MMain.NT.DECRIPTA(ScriptCarrello, "")
        Fed.ScriptPartenza = ScT
        Fed.SimpleButton3.Enabled = False
        Fed.SimpleButton3.Appearance.BackColor = Color.Gray
        Fed.SimpleButton3.Visible = False
        Fed.SimpleButton2.Text = MMain.NT.TR("UPDATE")
        Fed.Label1.Text = MMain.NT.TR("SCRIPT") & " - " & MMain.NT.TR("CART")
        Fed.AggiungiOggetto("carttable")
        Dim Script As CLUA.CScriptLUA = MMain.LUA.GeneraScript("xxx", "", CPocketSell.TipoScript.AzioneScheda, MMain.Errore)
        Fed.CaricaOggetti(Script)
        Fed.ShowDialog()
        If Fed.ScriptSalvato <> ScT Then
            ScriptCarrello = MMain.NT.CRIPTA(Fed.ScriptSalvato, "")
        End If
    End Sub
    ''' <summary>
    ''' ValidazioneOrari is attached to ValidazionePreChiusura, so it runs before the dialog closes.
    ''' </summary>
    Private Sub PremutoOrariLavoro(sender As Object, e As EventArgs)
        Dim F As New FSceltaSuTabella
        F.Text = MMain.NT.TR("WORKINGHOURS")
        AddHandler F.ValidazionePreChiusura, AddressOf ValidazioneOrari
        F.CTabella1.VistaGriglia.Columns.Clear()
        Dim G As GridColumn
        ' The day column comes from the DB helper using a weekday-list field, while FROM and TO
        ' share the masked editor RT, whose "t" mask shows and edits short times.
        G = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, F.CTabella1.VistaGriglia, F.CTabella1, New CDati.CCampo(CDati.TipoCampo.ElencoGiorniSettimana, "giorno", MMain.NT.TR("DAY"), 60, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, MMain.Errore, False)
        Dim RT As New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
        RT.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.DateTime
        RT.Mask.EditMask = "t"
        RT.Mask.UseMaskAsDisplayFormat = True
        G = New GridColumn
        G.Caption = MMain.NT.TR("FROM")
        G.FieldName = "da"
        G.Width = 70
        G.ColumnEdit = RT
        G.VisibleIndex = 1
        G.OptionsColumn.FixedWidth = True
        F.CTabella1.VistaGriglia.Columns.Add(G)
        G = New GridColumn
        G.Caption = MMain.NT.TR("TO")
        G.FieldName = "a"
        G.Width = 70
        G.ColumnEdit = RT
        G.VisibleIndex = 2
        G.OptionsColumn.FixedWidth = True
        F.CTabella1.VistaGriglia.Columns.Add(G)
        ' The DataTable column names must match the grid FieldNames giorno, da and a, or the cells
        ' stay unbound.
        Dim TabellaDati As New DataTable
        Dim NC As DataColumn
        NC = New DataColumn
        NC.ColumnName = "giorno"
        NC.DataType = Type.GetType("System.String")
        TabellaDati.Columns.Add(NC)
        NC = New DataColumn
        NC.ColumnName = "da"
        NC.DataType = Type.GetType("System.DateTime")
        TabellaDati.Columns.Add(NC)
        NC = New DataColumn
        NC.ColumnName = "a"
        NC.DataType = Type.GetType("System.DateTime")
        TabellaDati.Columns.Add(NC)
        For Each Ob As JObject In Orari
            Dim NRG As DataRow
            NRG = TabellaDati.NewRow
            ' The stored DAY number indexes GiorniSettimana, and element 0 of that entry is shown.
            ' GiornoSettimanaToNumero turns the shown text back into a number when saving.
            NRG("giorno") = MMain.DB.GiorniSettimana(CInt(Ob("DAY")))(0)
            NRG("da") = Ob("FROM")
            NRG("a") = Ob("TO")
            TabellaDati.Rows.Add(NRG)
        Next
        F.CTabella1.TabellaDati = TabellaDati
        F.ShowDialog()
        ' After a close with X, Orari is left untouched. Otherwise it is cleared and rebuilt from
        ' every grid row.
        If Not F.ChiusoConX Then
            Orari.Clear()
            For Each RI As DataRow In F.CTabella1.TabellaDati.Rows
                Dim O As JObject = New JObject
                O.Add("DAY", MMain.DB.GiornoSettimanaToNumero(CStr(RI("giorno"))))
                ' The short time is normalized to a colon separator, so a culture that formats
                ' 8:30 as "8.30" still stores "8:30".
                O.Add("FROM", Replace(FormatDateTime(CDate(RI("da")), DateFormat.ShortTime), ".", ":"))
                O.Add("TO", Replace(FormatDateTime(CDate(RI("a")), DateFormat.ShortTime), ".", ":"))
                Orari.Add(O)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Applies the window skin and background colour, and replaces the designer captions with
    ''' translated ones.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        LookAndFeel.SkinName = MMain.SkinFinestra
        BackColor = MMain.NT.ColoreSfondo
        TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo
        category.Properties.Caption = MMain.NT.TR("PARAMETER")
        category1.Properties.Caption = MMain.NT.TR("FEATURES")
        row.Properties.Caption = MMain.NT.TR("FORMTYPE")
        row1.Properties.Caption = MMain.NT.TR("ASSOCIATEDTABLE")
        category2.Properties.Caption = MMain.NT.TR("SUBTOTAL")
        SimpleButton4.Text = MMain.NT.TR("OK")
    End Sub
End Class
