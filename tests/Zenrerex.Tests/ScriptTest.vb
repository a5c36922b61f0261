' Covers the program's scripts end to end: the SalvaScript helper writes script rows straight into
' the LUA or VB script table, and each test then loads them through CSistema and runs them. Other
' tests drive the script editors and the main window's menus, often by invoking their non-public
' handlers through reflection. Every test starts from a fresh system from Ambiente and shares the
' static state in MMain (FM, NT, LUA, DB), so tests that reach the main window's popup menus build
' a new FMain first. Outcomes are read back from the database, from the loaded script indexes, or
' from a LUA script's globals.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Zenrerex

''' <summary>Scripts: LUA and VB event scripts stored in the database, the VB compiler's errors, expressions of fields.</summary>
Public Class ScriptTest
    ''' <summary>
    ''' Index key for the database-opening scripts: "**", the program name, "-" and the numeric
    ''' script type. SalvaScript stores "**" plus the program name as tablename, so rows it saves
    ''' with this type are found under this key once loaded.
    ''' </summary>
    Private ReadOnly Apertura As String = "**" & MMain.NomeProgramma & "-" & CInt(CPocketSell.TipoScript.AperturaDataBase)

    ''' <summary>A script row as the script editors save it (body encrypted by NT.CRIPTA), enabled for every user.</summary>
    Private Sub SalvaScript(S As CSistema, NomeTab As String, Corpo As String, Optional Tipo As CPocketSell.TipoScript = CPocketSell.TipoScript.AperturaDataBase)
        Dim c = S.CN.CreateCommand()
        ' The LUA table has an extra scriptclient column, set to 1 in the literal. In both
        ' statements eli and ind are 0 and scriptenable is 1, leaving five positional "?"
        ' placeholders.
        c.CommandText = "INSERT INTO " & NomeTab & "(gguid,eli,ind,tablename,scriptname,scripttype,scriptenable,scriptbody" &
            If(NomeTab = "so_scriptslua", ",scriptclient) VALUES (?,0,0,?,?,?,1,?,1)", ") VALUES (?,0,0,?,?,?,1,?)")
        ' The placeholders are bound by position, so this order must match the column list: gguid,
        ' tablename, scriptname, scripttype, encrypted body. Every row is named "prova", which
        ' later tests assert on.
        For Each v In {Guid.NewGuid.ToString, "**" & MMain.NomeProgramma, "prova", CInt(Tipo), MMain.NT.CRIPTA(Corpo, "")}
            c.Parameters.AddWithValue("?", v)
        Next
        c.ExecuteNonQuery()
    End Sub

    <Fact>
    Public Sub ScriptLUAdellAperturaLavoraSulDataBase()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim Errore As New CPocketSell.CErrore
        ' A LUA body is a JSON dictionary with the keys D-ONE and BODY. This body queries its own
        ' table and, when a result comes back, renames every row to "fatto", which is what the
        ' final assertion reads.
        Dim Corpo As New Dictionary(Of String, String) From {{"D-ONE", "0"}, {"BODY", "if database.getsql(""SELECT * FROM so_scriptslua"") != nil then database.setsql(""UPDATE so_scriptslua SET scriptname='fatto'"") end"}}
        SalvaScript(S, "so_scriptslua", JsonConvert.SerializeObject(Corpo))
        ' Loading must come after the insert, so that the index holds the new row.
        Assert.True(S.CaricaElencoScript(True, Errore), Errore.MessaggioErrore)
        ' Every LUA script stored under the opening key runs, and any failure reports its message.
        For Each SL As CLUA.CScriptLUA In S.IndiceScriptLUA(Apertura)
            Assert.True(MMain.LUA.Esegui(SL, Errore, True), Errore.MessaggioErrore)
        Next
        Assert.Equal("fatto", S.Tabella("SELECT scriptname FROM so_scriptslua").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub ScriptVBdellAperturaCompilatoEdEseguito()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim Errore As New CPocketSell.CErrore
        ' The program script resource gets one statement injected after GERROR.Reset(), which sets
        ' the system's label. A matching label at the end therefore proves the compiled code
        ' actually ran.
        SalvaScript(S, "so_scripts", Global.Zenrerex.My.Resources.Script_Program.Replace("GERROR.Reset()", "GERROR.Reset() : NT.Sistema.Etichetta = ""dallo script"""))
        Assert.True(S.CaricaElencoScript(True, Errore), Errore.MessaggioErrore)
        ' For VB scripts the index holds one compiled object per key, and Execute receives the
        ' main form, NT and DB.
        Assert.True(S.IndiceScript(Apertura).Execute(MMain.FM, MMain.NT, MMain.DB, Errore), Errore.MessaggioErrore)
        Assert.Equal("dallo script", S.Etichetta)
    End Sub

    ' "+" on the LUA and on the VB script tab opens the Card / Table / Program menu, whose Program item makes the script.
    <Fact>
    Public Sub PiuApreIlMenuEFaLoScript()
        Ambiente.NuovoSistema()
        Dim Errore As New CPocketSell.CErrore
        MMain.FM = New FMain
        Dim L As New CEditorScriptLUA, V As New CEditorScript
        Using F As New Windows.Forms.Form
            F.Controls.Add(L) : F.Controls.Add(V) : F.Show()
            Assert.True(L.CaricaScript(Errore) AndAlso V.CaricaScript(Errore), Errore.MessaggioErrore)
            For Each T In {L.CTabella1, V.CTabella1}
                ' Premi presses the Add button, which fills BottoniMenuPop. Hiding the popup PM
                ' keeps it from staying open while the items are checked.
                SchemaTest.Premi(T, CTabella.TipoBottone.Aggiungi)
                MMain.FM.PM.Hide()
                Assert.Equal({"CARD", "TABLE", "PROGRAM"}.Select(Function(k) MMain.NT.TR(k)), MMain.FM.BottoniMenuPop.Select(Function(b) b.Caption))
                ' The Program item is found by its Tag, an object array whose first element is
                ' "SCRIPTPROGRAMMA". Last takes the most recently added matching item.
                MMain.FM.BM.Items.Cast(Of DevExpress.XtraBars.BarItem).Last(Function(b) TypeOf b.Tag Is Object() AndAlso b.Tag(0) = "SCRIPTPROGRAMMA").PerformClick()
                ' The new script is the last row of the editor's data table, and its tablename is
                ' the program key.
                Assert.Equal("**" & MMain.NomeProgramma, T.TabellaDati.Rows(T.TabellaDati.Rows.Count - 1)("tablename"))
            Next
        End Using
    End Sub

    ' The VB script tab's "+" menu lists the row counter, archive and print scripts under Table.
    <Fact>
    Public Sub PiuMetteGliScriptDiRigaSottoTabella()
        Ambiente.NuovoSistema()
        Dim Errore As New CPocketSell.CErrore
        MMain.FM = New FMain
        Using F As New Windows.Forms.Form, V As New CEditorScript
            F.Controls.Add(V) : F.Show()
            Assert.True(V.CaricaScript(Errore), Errore.MessaggioErrore)
            SchemaTest.Premi(V.CTabella1, CTabella.TipoBottone.Aggiungi)
            MMain.FM.PM.Hide()
            Dim Tabella = CType(MMain.FM.BottoniMenuPop.Single(Function(b) b.Caption = MMain.NT.TR("TABLE")), DevExpress.XtraBars.BarSubItem)
            ' Element 1 of each Table submenu item's Tag holds the script type number. The ranks
            ' of the types it offers are collected here.
            Dim Tipi = Tabella.LinksPersistInfo.Cast(Of DevExpress.XtraBars.LinkPersistInfo).Select(Function(l) CInt(l.Item.Tag(1))).ToList()
            For Each T In {CPocketSell.TipoScript.AcquisizioneContatoreRiga, CPocketSell.TipoScript.PreArchiviazioneRiga, CPocketSell.TipoScript.PostStampaRiga}
                Assert.Contains(CInt(T), Tipi)
            Next
        End Using
    End Sub

    ' The "Edit" link of a script row opens its editor; the click closes the cell's link, and the program goes on.
    <Fact>
    Public Sub LinkModificaApreLoScript()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim Errore As New CPocketSell.CErrore
        ' An AzioneProgramma row with an empty BODY is enough to give the grid one row with an
        ' Edit link.
        SalvaScript(S, "so_scriptslua", JsonConvert.SerializeObject(New Dictionary(Of String, String) From {{"D-ONE", "0"}, {"BODY", ""}}), CPocketSell.TipoScript.AzioneProgramma)
        MMain.FM = New FMain
        Dim L As New CEditorScriptLUA
        Using F As New Windows.Forms.Form With {.Width = 1200, .Height = 500}
            L.Dock = Windows.Forms.DockStyle.Fill : F.Controls.Add(L) : F.Show()
            Assert.True(L.CaricaScript(Errore), Errore.MessaggioErrore)
            ' The script grid is the only DataGridView inside the CTabella's Griglia.
            Dim T = L.CTabella1.Griglia.Controls.OfType(Of Windows.Forms.DataGridView).Single()
            T.CurrentCell = T(T.Columns("tedita").Index, 0)
            ' OnCellClick is protected, so it is invoked through reflection on the tedita column
            ' of row 0. This is the click that puts a link control over the cell.
            GetType(Windows.Forms.DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(T, {New Windows.Forms.DataGridViewCellEventArgs(T.CurrentCell.ColumnIndex, 0)})
            ' Single requires exactly one HyperLinkEdit to be showing after the cell click.
            Dim Link = Ambiente.Discendenti(L).OfType(Of DevExpress.XtraEditors.HyperLinkEdit).Single()
            ' A click on the link as the control receives it: down, click, up.
            Dim M As New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 3, Link.Height \ 2, 0)
            ' Down and up receive the left-button arguments at x 3 and half the link's height, so
            ' they land inside it. OnClick receives EventArgs.Empty.
            For Each Passo In {"OnMouseDown", "OnClick", "OnMouseUp"}
                GetType(Windows.Forms.LinkLabel).GetMethod(Passo, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Link, {If(Passo = "OnClick", EventArgs.Empty, M)})
            Next
            ' The link must have opened exactly one LUA editor, and its NomeScript comes from the
            ' row saved as "prova".
            Dim Editor = Windows.Forms.Application.OpenForms.OfType(Of FEditorScriptLUA).Single()
            Assert.Equal("prova", Editor.NomeScript)
            ' Closing the editor keeps it from being found by later lookups of open forms.
            Editor.Close()
        End Using
    End Sub

    ' The actions button of the top bar lists the VB program action with the LUA one.
    <Fact>
    Public Sub AzioniVBeLUAnelMenuAzioni()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim Errore As New CPocketSell.CErrore
        ' One action script is saved in each table, so the actions menu has one VB item and one
        ' LUA item to list.
        SalvaScript(S, "so_scripts", Global.Zenrerex.My.Resources.Script_Program, CPocketSell.TipoScript.AzioneProgramma)
        SalvaScript(S, "so_scriptslua", JsonConvert.SerializeObject(New Dictionary(Of String, String) From {{"D-ONE", "0"}, {"BODY", ""}}), CPocketSell.TipoScript.AzioneProgramma)
        Assert.True(S.CaricaElencoScript(True, Errore), Errore.MessaggioErrore)
        MMain.FM = New FMain
        MMain.FM.VisualizzaPulsanteScript()
        Dim P = MMain.FM.TileNavPane2
        ' Scans x from 0 along the pane's middle height until CalcHitInfo reports NavButton6, then
        ' moves the cursor there. First throws if no point hits the button.
        Windows.Forms.Cursor.Position = P.PointToScreen(Enumerable.Range(0, P.Width).Select(Function(x) New Drawing.Point(x, P.Height \ 2)).First(Function(q) P.ViewInfo.CalcHitInfo(q).ButtonInfo.Button Is MMain.FM.NavButton6))
        ' The click handler is private and is called with Nothing for both the sender and the
        ' arguments.
        GetType(FMain).GetMethod("NavButton6_ElementClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(MMain.FM, {Nothing, Nothing})
        MMain.FM.PM.Hide()
        ' The menu's items are compared by the first element of their Tags, in order: the VB
        ' action first, then the LUA one.
        Assert.Equal({"SCRIPTAZIONEPROGRAMMA", "SCRIPTAZIONEPROGRAMMALUA"}, MMain.FM.BottoniMenuPop.Select(Function(b) CStr(b.Tag(0))))
    End Sub

    <Fact>
    Public Sub ScriptVBConErroreDaEAAA()
        Ambiente.Prepara()
        Dim Errore As New CPocketSell.CErrore
        ' The class is never closed, so GeneraScript returns Nothing. It fills Errore with the
        ' code EAAA and a message that mentions "End Class".
        Assert.Null(MMain.NT.GeneraScript("Class CScript_Program : Inherits CScriptBase", False, CPocketSell.TipoScript.AperturaDataBase, Errore))
        Assert.Equal("EAAA", Errore.CodiceErrore)
        Assert.Contains("End Class", Errore.MessaggioErrore)
    End Sub

    <Fact>
    Public Sub ScriptLUAConErroreDiSintassi()
        Ambiente.Prepara()
        Dim Errore As New CPocketSell.CErrore
        ' "if then" is not valid LUA; the failure is checked where Esegui runs the script, through
        ' its return value and the code eLUA4.
        Dim SL As CLUA.CScriptLUA = MMain.LUA.GeneraScript("x", MMain.NT.CRIPTA("if then", ""), CPocketSell.TipoScript.AzioneProgramma, Errore)
        Assert.False(MMain.LUA.Esegui(SL, Errore, True))
        Assert.Equal("eLUA4", Errore.CodiceErrore)
    End Sub

    <Fact>
    Public Sub EspressioneDiCampiCalcolata()
        Ambiente.NuovoSistema()
        Dim Errore As New CPocketSell.CErrore
        Dim T As New CTabella With {.TabellaDati = New DataTable("prova")}
        For Each c In {"a", "b", "c"} : T.TabellaDati.Columns.Add(c, GetType(Double)) : Next
        Dim R As DataRow = T.TabellaDati.NewRow() : R("a") = 3 : R("b") = 4 : R("c") = 0
        ' The expression's key names the target column. With a=3 and b=4, [a] * [b] + 1 gives 3 ×
        ' 4 + 1 = 13, which replaces the 0 in c.
        T.Espressioni = New List(Of JObject) From {JObject.Parse("{""key"":""[c]"",""exp"":""[a] * [b] + 1""}")}
        Assert.True(New CEspressioni().CalcolaEspressioniTabella(T, R, Errore), Errore.MessaggioErrore)
        Assert.Equal(13.0, CDbl(R("c")))
    End Sub

    ' A card script that sets the same mail template value twice: the notification keeps the last one.
    <Fact>
    Public Sub NotificaConValoreDiModelloRiscritto()
        Ambiente.NuovoSistema()
        Dim Errore As New CPocketSell.CErrore
        ' The script adds the template value "totale" twice, first 12 and then 15. The
        ' notification stored in the global n must hold only the later value.
        Dim SL As CLUA.CScriptLUA = MMain.LUA.GeneraScript("x", MMain.NT.CRIPTA("n = dataview.newnotification()" & vbLf & "n.addvaluetemplatemail(""totale"", 12)" & vbLf & "n.addvaluetemplatemail(""totale"", 15)", ""), CPocketSell.TipoScript.ApriScheda, Errore)
        ' A card script needs a detail on its dataview global before it runs, here one of table
        ' clienti.
        CType(SL.Script.Globals("dataview"), CLUA.DataView).Dettaglio = New CDettaglioMobile With {.NomeTabella = "clienti", .GGUID = ""}
        Assert.True(MMain.LUA.Esegui(SL, Errore, True), Errore.MessaggioErrore)
        Assert.Equal(15.0, CDbl(CType(SL.Script.Globals("n"), CLUA.Notification).Notifica.Parametri("VALTEMP")("totale")))
    End Sub

    ' A superuser turns on the D-ONE flag of a LUA script in its editor and saves the row: the flag is stored.
    <Fact>
    Public Sub ScriptLUAconDONEattivatoSalvato()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim Errore As New CPocketSell.CErrore
        SalvaScript(S, "so_scriptslua", JsonConvert.SerializeObject(New Dictionary(Of String, String) From {{"D-ONE", "0"}, {"BODY", ""}}), CPocketSell.TipoScript.AzioneProgramma)
        MMain.FM = New FMain
        Using F As New Windows.Forms.Form, L As New CEditorScriptLUA, Ed As New FEditorScriptLUA
            F.Controls.Add(L) : F.Show()
            Assert.True(L.CaricaScript(Errore), Errore.MessaggioErrore)
            ' The editor is bound to the loaded row and refreshed from it before the flag is
            ' toggled.
            Ed.CEditor = L : Ed.Riga = L.CTabella1.TabellaDati.Rows(0) : Ed.aggiorna()
            ' Per the test's description, this private handler switches D-ONE on in the editor.
            GetType(FEditorScriptLUA).GetMethod("NavButton3_ElementClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Ed, {Nothing, Nothing})
            Ed.SalvaScript()
        End Using
        ' The stored body is decrypted and parsed back into a dictionary, and D-ONE must now read
        ' "1".
        Dim Corpo = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(MMain.NT.DECRIPTA(S.Tabella("SELECT scriptbody FROM so_scriptslua").Rows(0)(0), ""))
        Assert.Equal("1", Corpo("D-ONE"))
    End Sub

    ' A VB script renamed in its editor and saved replaces the compiled script that runs.
    <Fact>
    Public Sub ScriptVBrinominatoSostituisceQuelloInUso()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim Errore As New CPocketSell.CErrore
        SalvaScript(S, "so_scripts", Global.Zenrerex.My.Resources.Script_Program, CPocketSell.TipoScript.AzioneProgramma)
        Assert.True(S.CaricaElencoScript(True, Errore), Errore.MessaggioErrore)
        ' An ElencoScript entry holds the name at index 2 and the compiled object at index 3. The
        ' old object is kept to compare by reference after the save.
        Dim Vecchio As Object = S.ElencoScript.Single()(3)
        MMain.FM = New FMain
        Using F As New Windows.Forms.Form, V As New CEditorScript, Ed As New FEditorScript
            F.Controls.Add(V) : F.Show()
            Assert.True(V.CaricaScript(Errore), Errore.MessaggioErrore)
            Ed.CEditor = V : Ed.Riga = V.CTabella1.TabellaDati.Rows(0)
            ' As the script name item does: the row and the editor take the new name.
            Ed.Riga("scriptname") = "nuovo" : Ed.NomeScript = "nuovo"
            ' SimpleButton2 is the editor's save button. Saving must leave one entry under the new
            ' name with a newly compiled object.
            GetType(FEditorScript).GetMethod("SimpleButton2_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Ed, {Nothing, EventArgs.Empty})
        End Using
        Assert.Equal("nuovo", S.ElencoScript.Single()(2))
        Assert.NotSame(Vecchio, S.ElencoScript.Single()(3))
    End Sub

    ' A VB script unticked in the Enable column and saved stops at once, and a new one runs, each as it is stored.
    <Fact>
    Public Sub ScriptVBabilitatoComeSalvato()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim Errore As New CPocketSell.CErrore
        SalvaScript(S, "so_scripts", Global.Zenrerex.My.Resources.Script_Program, CPocketSell.TipoScript.AzioneProgramma)
        Assert.True(S.CaricaElencoScript(True, Errore), Errore.MessaggioErrore)
        MMain.FM = New FMain
        Using F As New Windows.Forms.Form, V As New CEditorScript
            F.Controls.Add(V) : F.Show()
            Assert.True(V.CaricaScript(Errore), Errore.MessaggioErrore)
            ' As the Enable check box does.
            V.CTabella1.TabellaDati.Rows(0)("abilitato") = 0 : V.CTabella1.TabellaDati.Rows(0)("NN") = True
            ' Adds a second row named "nuovo" of the same key and type, so one save stores both
            ' the disabled row and the new one.
            V.AggiungiNuovaRigaTabella("**" & MMain.NomeProgramma, CPocketSell.TipoScript.AzioneProgramma, "nuovo")
            Assert.True(V.Salva(Errore), Errore.MessaggioErrore)
        End Using
        ' Ordered by ind: the original "prova" is stored disabled (0) and the new row is stored
        ' enabled (1).
        Assert.Equal({"0 prova", "1 nuovo"}, S.Tabella("SELECT scriptenable, scriptname FROM so_scripts ORDER BY ind").Rows.Cast(Of DataRow).Select(Function(R) R(0) & " " & R(1)))
        ' Only the enabled script remains loaded, so the single entry is "nuovo".
        Assert.Equal("nuovo", S.ElencoScript.Single()(2))
    End Sub

    ' database.loadfile on a record that has a file, when the new file cannot be stored (files kept in a folder that is not set): the record keeps its file.
    <Fact>
    Public Sub LoadfileNonMemorizzatoLasciaIlFilePrecedente()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim Errore As New CPocketSell.CErrore
        ' A random six-character suffix gives each run its own table.
        Dim Tab = "t" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Assert.True(MMain.DB.CreaTabella(Tab, S, Errore) AndAlso MMain.DB.SalvaCampo(New CDati.CCampo("allegato", Tab, CDati.TipoCampo.File), S, Errore, False), Errore.MessaggioErrore)
        Assert.True(S.EseguiSQL("INSERT INTO " & Tab & "(gguid) VALUES ('r1')", Errore, "T1"), Errore.MessaggioErrore)
        Dim Origine = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllText(Origine, "primo")
        Dim D As New CLUA.DataBase
        ' With the default storage settings the first file is stored, and the field gets its
        ' gguidfile.
        Assert.True(D.loadfile(Origine, Tab, "allegato", "r1"))
        ' Files are no longer kept in the database and no folder is set, so the second store
        ' fails.
        S.SalvaFileInDB = False : S.PercorsoSalvataggioFile = ""
        Assert.False(D.loadfile(Origine, Tab, "allegato", "r1"))
        ' The field's JSON still names the first file's gguidfile, and that file still returns
        ' "primo".
        Dim GG As String = JObject.Parse(S.Tabella("SELECT allegato FROM " & Tab).Rows(0)(0))("gguidfile").ToString
        Assert.Equal("primo", System.Text.Encoding.UTF8.GetString(MMain.DB.RecuperaFile(S, Tab, GG)))
    End Sub

    ' A script saves the same document with an appended one as HTML twice: the second file has the appended document too.
    <Fact>
    Public Sub SavehtmlDueVolteConDocumentoAggiunto()
        Ambiente.NuovoSistema()
        MMain.FM = New FMain
        Dim Doc As New CLUA.Document With {.Stampa = System.Text.Encoding.UTF8.GetBytes("principale"), .pagewidth = 8.27, .pageheight = 11.69}
        Doc.adddocument(New CLUA.Document With {.Stampa = System.Text.Encoding.UTF8.GetBytes("allegato")})
        Dim Uscita = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".html")
        ' Writes to the same path twice, so the assertion checks the second write, which must
        ' still include the appended document.
        Doc.savehtml(Uscita)
        Doc.savehtml(Uscita)
        Assert.Contains("allegato", File.ReadAllText(Uscita))
    End Sub
End Class
