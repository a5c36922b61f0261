' Windows Forms editor for Lua scripts. It hosts a FastColoredTextBox with autocomplete, and it
' fills side panels with a glossary of objects and methods, the database tables and fields, and
' saved code fragments. It runs the text through a MoonSharp script object and saves it either
' into a data row through CEditor or to a file. The MODATT flag records unsaved edits: each text
' change sets it and successful saves, opens and explicit closes clear it, and FormClosing reads
' it to decide whether to ask before closing. Status feedback goes to NavButton2 in green or red,
' and Timer1 restores the neutral look five seconds later.
Imports DevExpress.XtraBars.Navigation
Imports FastColoredTextBoxNS
Imports MoonSharp.Interpreter.Loaders
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Text.RegularExpressions

Friend Class FEditorScriptLUA

    ''' <summary>
    ''' Unsaved-changes flag. RC_TextChanged sets it on every change, including changes made by
    ''' code, so any method that loads text must clear it afterwards.
    ''' </summary>
    Private MODATT As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses for TextChanged, KeyDown, MouseDown and the
    ''' delayed events attach. It is created here but only placed on the form in
    ''' FEditorScriptLUA_Load.
    ''' </summary>
    Private WithEvents RC As New FastColoredTextBox
    Private popmenu As AutocompleteMenu
    ''' <summary>
    ''' Names of glossary objects added with Classe True. RC_TextChanged highlights each of them as
    ''' a whole word with style 3.
    ''' </summary>
    Private nomioggetti As New List(Of String)
    ''' <summary>
    ''' Items created for the popup now being built. ResettaPopMenu removes them from BM before each
    ''' new menu, so items from earlier menus do not pile up.
    ''' </summary>
    Private BottoniMenuPop As New List(Of DevExpress.XtraBars.BarItem)
    ''' <summary>
    ''' A System.Timers.Timer whose SynchronizingObject is set in the constructor, so Elapsed runs
    ''' on the form's thread and can change controls.
    ''' </summary>
    Private Timer1 As New System.Timers.Timer
    Public NomeScript As String = ""
    Public NomeTabella As String = ""
    Public CEditor As CEditorScriptLUA = Nothing
    Private _Riga As DataRow = Nothing
    Dim Etichetta_Metodo As Label = Nothing
    Dim Etichetta_Oggetto As Label = Nothing
    Dim ControlliHelp As New List(Of Control)
    Dim CorpoHelp As String = ""
    ''' <summary>
    ''' Text that aggiorna copies into RC. The Riga setter fills it from BODY, and ScriptPartenza
    ''' fills it from the starting script.
    ''' </summary>
    Private testo As String = ""
    Private NodoAttuale As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
    ''' <summary>
    ''' Autocomplete source for popmenu. AggiungiMetodoLUA fills it while the glossary loads.
    ''' </summary>
    Dim listacomandi As CListaComandi

    ''' <summary>
    ''' A non-empty value makes the Shown handler call aggiorna so the starting script appears.
    ''' </summary>
    Private _ScriptPartenza As String = ""

    ''' <summary>
    ''' Every item made for the previous popup is removed from BM.Items and the list is emptied. The
    ''' menu builders call this first.
    ''' </summary>
    Public Sub ResettaPopMenu()
        For Each b As DevExpress.XtraBars.BarItem In BottoniMenuPop
            BM.Items.Remove(b)
        Next
        BottoniMenuPop.Clear()
    End Sub

    ''' <summary>
    ''' Assigning RC.Text raises TextChanged, which sets MODATT. Clearing the flag as the last step
    ''' keeps freshly loaded text from counting as an unsaved change.
    ''' </summary>
    Public Sub aggiorna()
        RC.Show()
        RC.Text = testo
        RC.Update()
        RC.Refresh()
        MODATT = False
    End Sub

    ''' <summary>
    ''' Assigning a row loads its script. scriptbody goes through NT.DECRIPTA and is parsed as a
    ''' JSON string dictionary that must hold the D-ONE and BODY keys, or the lookups throw. A
    ''' Nothing row only reloads the glossary for ScriptLocale.
    ''' </summary>
    Public Property Riga As DataRow
        Get
            Return _Riga
        End Get
        Set(value As DataRow)
            _Riga = value
            If Not IsNothing(_Riga) Then
                Dim dd As Dictionary(Of String, String) = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(NT.DECRIPTA(_Riga("scriptbody"), ""))
                ' The string value is compared with 1 through VB conversion. "1" gives the caption
                ' "Script [SU]" and anything else, such as "0", gives "NO Script [SU]".
                ' SalvaScript later reads this caption back to rebuild the flag.
                If dd("D-ONE") = 1 Then
                    NavButton3.Caption = "Script [SU]"
                Else
                    NavButton3.Caption = "NO Script [SU]"
                End If
                NomeScript = _Riga("scriptname")
                NomeTabella = _Riga("tablename")
                Label1.Text = _Riga("scriptname")
                If _Riga("tablename") <> "" Then
                    Me.Text = "Script Lua (" & _Riga("tablename") & ")"
                End If
                ' BODY only goes into testo here. It reaches RC when aggiorna runs.
                testo = dd("BODY")
                ' The script object is built from the row so the glossary panel reflects the
                ' objects this script type exposes. If building fails, the error is shown and
                ' ScriptLocale from the constructor is used instead.
                Dim sc As CLUA.CScriptLUA = LUA.GeneraScript(_Riga("gguid"), _Riga("scriptbody"), _Riga("scripttype"), Errore)
                If IsNothing(sc) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    sc = ScriptLocale
                End If
                CaricaOggetti(sc)
            Else
                CaricaOggetti(ScriptLocale)
            End If
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        Me.LookAndFeel.SkinName = SkinFinestra
        MemoEdit1.Text = Now.ToString & vbNewLine


        ' The interval is 5000 ms, so a status message stays for five seconds. The handler is
        ' attached with AddHandler because Timer1 is not declared WithEvents.
        Timer1.Stop()
        Timer1.Interval = 5000
        Timer1.SynchronizingObject = Me
        AddHandler Timer1.Elapsed, AddressOf Timer1_Tick

        ' Lua output is written to this memo. Activated reassigns it and Closed clears it, so with
        ' several editors open the output goes to the one activated last.
        LUA.GestoreOutput.Testo = MemoEdit1

        ' The autocomplete menu is bound to RC, and listacomandi shares both objects. Its items
        ' are assigned in Load.
        popmenu = New AutocompleteMenu(RC)

        listacomandi = New CListaComandi(popmenu, RC)

        If NT.SuperU Then
            NavButton3.Visible = True
        End If
        Csql1.Editor = Me


        SimpleButton2.Text = NT.TR("SAVE")
        SimpleButton1.Text = NT.TR("ACTIONS")
        SimpleButton5.Text = NT.TR("GUIDE")
        SimpleButton5.Visible = DistributoreLanveBex

        NavButton2.Caption = NT.TR("READY")
        XtraTabPage4.Text = NT.TR("TABLES")
        XtraTabPage3.Text = NT.TR("GLOSSARY")
        XtraTabPage5.Text = NT.TR("FRAGMENTS")


        ' ScriptLocale must exist before any Riga assignment, because the Riga setter and the run
        ' button both use it. Fragments are loaded from disk only once, while FrammentiLUA is
        ' still Nothing.
        ScriptLocale = LUA.InizializzaScript("00000000-0000-0000-0000-000000000000")
        If IsNothing(FrammentiLUA) Then
            CaricaFrammentiLUA()
        End If

        ' The help column starts with width 0. PremoVoceMenu and NavButton7 widen it to 300.
        TableLayoutPanel1.ColumnStyles(1).Width = 0

        ' Etichetta_Metodo is Nothing before this call, so the AddHandler below needs this call to
        ' leave it assigned.
        NT.InizializzaHelpLUA(Contenitore, Etichetta_Oggetto, Etichetta_Metodo, ControlliHelp)
        AddHandler Etichetta_Metodo.Click, AddressOf Metodo_Click
    End Sub

    ''' <summary>
    ''' The method label's Tag string is inserted at the caret, and focus goes back to the editor.
    ''' </summary>
    Private Sub Metodo_Click(sender As Object, e As EventArgs)
        RC.InsertText(CType(CType(sender, Label).Tag, String), True)
        RC.Focus()
    End Sub

    Public Sub VisualizzaNormale()
        NavButton2.Caption = NT.TR("READY")
        TileNavPane1.Appearance.BackColor = Color.FromArgb(255, 70, 73, 88)
    End Sub

    Private Sub Timer1_Tick(obj As Object, e As EventArgs)
        VisualizzaNormale()
        Timer1.Stop()
    End Sub

    ''' <summary>
    ''' Empty messages are ignored. A running timer is stopped first so the five-second reset counts
    ''' from the newest message and not from an older one.
    ''' </summary>
    Public Sub VisualizzaConferma(Messaggio As String)

        If Messaggio <> "" Then
            If Timer1.Enabled Then
                Timer1.Stop()
            End If
            NavButton2.Caption = Messaggio
            TileNavPane1.BeginUpdate()
            TileNavPane1.Appearance.BackColor = Color.ForestGreen
            TileNavPane1.EndUpdate()
            TileNavPane1.Refresh()
            Timer1.Start()
        End If
    End Sub

    ''' <summary>
    ''' Delegate used to re-enter VisualizzaErrore on the UI thread.
    ''' </summary>
    Delegate Sub CallBackVisualizzaErrore(ByVal messaggio As String)
    ''' <summary>
    ''' This can be called from another thread: it then calls itself again through FM.Invoke with
    ''' the same message. On the UI thread it logs the message with ScriviErrorLog before showing it
    ''' in red.
    ''' </summary>
    Public Sub VisualizzaErrore(Messaggio As String)
        If Me.InvokeRequired Then
            Dim d As New CallBackVisualizzaErrore(AddressOf VisualizzaErrore)
            FM.Invoke(d, New Object() {Messaggio})
        Else
            If Messaggio <> "" Then
                If Timer1.Enabled Then
                    Timer1.Stop()
                End If
                ScriviErrorLog(Messaggio)
                NavButton2.Caption = Messaggio
                TileNavPane1.BeginUpdate()
                TileNavPane1.Appearance.BackColor = Color.IndianRed
                TileNavPane1.EndUpdate()
                TileNavPane1.Refresh()
                Timer1.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The output target is cleared so Lua output no longer goes to this closed form's memo.
    ''' </summary>
    Private Sub FEditorScriptLUA_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        LUA.GestoreOutput.Testo = Nothing
    End Sub

    ''' <summary>
    ''' One value sets three fields: testo for display, _ScriptPartenza so Shown refreshes RC, and
    ''' ScriptSalvato so the saved copy starts equal to the starting script.
    ''' </summary>
    Public WriteOnly Property ScriptPartenza As String
        Set(value As String)
            testo = value
            _ScriptPartenza = value
            ScriptSalvato = value
        End Set
    End Property

    ''' <summary>
    ''' SalvaScript updates this when there is no CEditor, which keeps the saved text in memory
    ''' instead of in a row.
    ''' </summary>
    Public ScriptSalvato As String = ""
    Private ScriptLocale As CLUA.CScriptLUA = Nothing

    ''' <summary>
    ''' There are two paths. With CEditor, the grid's pending cell edit is closed and posted first
    ''' so it does not later overwrite the row. The script is then rebuilt as a D-ONE plus BODY
    ''' dictionary, serialised, passed through NT.CRIPTA and handed to CEditor.SalvaRiga. Without
    ''' CEditor, only ScriptSalvato changes. MODATT is cleared only when the save succeeds.
    ''' </summary>
    Public Sub SalvaScript()
        If Not IsNothing(CEditor) Then
            CEditor.CTabella1.VistaGriglia.CloseEditor()
            CEditor.CTabella1.VistaGriglia.PostEditor()
            Dim dd As New Dictionary(Of String, String)
            ' These are the two captions that mean the flag is on: one is set by the Riga setter
            ' and the other by the NavButton3 toggle.
            If NavButton3.Caption = "Script [SU]" OrElse NavButton3.Caption = "Script D-ONE" Then
                dd.Add("D-ONE", 1)
            Else
                dd.Add("D-ONE", 0)
            End If
            dd.Add("BODY", LUA.PreparaScript(RC.Text))
            ' This path needs Riga to have been assigned; a Nothing row here throws, and the outer
            ' callers report it.
            Riga("scriptbody") = NT.CRIPTA(JsonConvert.SerializeObject(dd), "")
            Riga("scriptname") = NomeScript
            Riga("NN") = True
            If Not CEditor.SalvaRiga(Riga, Errore) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            Else
                MODATT = False
                If Not IsNothing(FM) Then
                    ' Silent sync runs only when the system setting SincronizzaSuSalva is on.
                    If NT.Sistema.SincronizzaSuSalva Then
                        FM.SincronizzaSilenzioso()
                    End If
                End If
                VisualizzaConferma(NT.TR("SAVECOMPLETE"))
            End If
        Else

            ScriptSalvato = LUA.PreparaScript(RC.Text)
            MODATT = False
            VisualizzaConferma(NT.TR("SAVECOMPLETE"))
        End If

    End Sub

    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        SalvaScript()
    End Sub

    ''' <summary>
    ''' Both "NO" captions become "Script D-ONE", and any other caption becomes "NO Script D-ONE".
    ''' After the first click the "[SU]" wording is gone.
    ''' </summary>
    Private Sub NavButton3_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton3.ElementClick
        If NavButton3.Caption = "NO Script D-ONE" OrElse NavButton3.Caption = "NO Script [SU]" Then
            NavButton3.Caption = "Script D-ONE"
        Else
            NavButton3.Caption = "NO Script D-ONE"
        End If
    End Sub

    Private Sub FEditorScriptLUA_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        LUA.GestoreOutput.Testo = MemoEdit1
    End Sub

    ''' <summary>
    ''' Runs the editor text in ScriptLocale. The error holder is cleared first so an earlier run's
    ''' error is not reported again. Empty text exits with no message. An errorcode other than "" or
    ''' "E000" after DoString counts as failure even when nothing was thrown.
    ''' </summary>
    Private Sub SimpleButton3_Click(sender As Object, e As EventArgs) Handles SimpleButton3.Click
        VisualizzaNormale()
        Try

            LUA.GestoreErrore.errorcode = ""
            LUA.GestoreErrore.errormessage = ""
            If RC.Text = "" Then Exit Sub
            ScriptLocale.Script.DoString(LUA.PreparaScript(RC.Text))
            If LUA.GestoreErrore.errorcode <> "" And LUA.GestoreErrore.errorcode <> "E000" Then
                VisualizzaErrore(LUA.GestoreErrore.errormessage)
                Exit Sub
            End If
        Catch ex As MoonSharp.Interpreter.DynamicExpressionException
            VisualizzaErrore(ex.DecoratedMessage)
            Exit Sub
        Catch ex_i As MoonSharp.Interpreter.InternalErrorException
            VisualizzaErrore(ex_i.DecoratedMessage)
            Exit Sub
        Catch exs As MoonSharp.Interpreter.ScriptRuntimeException
            VisualizzaErrore(exs.DecoratedMessage)
            Exit Sub
        Catch ex_g As Exception
            VisualizzaErrore(ex_g.Message)
            Exit Sub
        End Try
        VisualizzaConferma("Success")
    End Sub

    ''' <summary>
    ''' Builds a submenu from Bottoni. Only the submenu joins BottoniMenuPop, so its children should
    ''' be created with AggiungiAMenu False to appear only inside it.
    ''' </summary>
    Public Function AggiungiMenuPopMenu(Descrizione As String, Immagine As Image, Bottoni As List(Of DevExpress.XtraBars.BarItem), Optional AggiungiAMenu As Boolean = True) As DevExpress.XtraBars.BarItem
        Dim b As DevExpress.XtraBars.BarItem = BM.Items.CreateMenu(Descrizione, Bottoni.ToArray)
        b.Caption = Descrizione
        b.Glyph = Immagine
        b.ItemAppearance.SetFont(FontEtichetta)
        If AggiungiAMenu Then BottoniMenuPop.Add(b)
        Return b
    End Function


    ''' <summary>
    ''' Verbo goes into Tag, and PremoBottonePOP reads element 0 as the verb. With no image, vuoto32
    ''' is used so captions stay aligned with the other items.
    ''' </summary>
    Public Function AggiungiVocePopMenu(Descrizione As String, Verbo() As Object, Immagine As Image, Optional AggiungiAMenu As Boolean = True) As DevExpress.XtraBars.BarItem
        Dim b As DevExpress.XtraBars.BarItem = BM.Items.CreateButton(Descrizione)
        b.Tag = Verbo
        If Not IsNothing(Immagine) Then
            b.Glyph = Immagine
        Else
            b.Glyph = My.Resources.Resources.vuoto32
        End If
        b.ItemAppearance.SetFont(FontEtichetta)
        If AggiungiAMenu Then BottoniMenuPop.Add(b)
        Return b
    End Function

    ''' <summary>
    ''' Rebuilds the actions menu on each click. Items appear in the order they are added to
    ''' BottoniMenuPop.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        ResettaPopMenu()
        Dim lb As New List(Of DevExpress.XtraBars.BarItem)

        Dim b As DevExpress.XtraBars.BarItem
        b = AggiungiVocePopMenu(NT.TR("SCRIPTNAME"), New Object() {"NOMESCRIPT"}, My.Resources.Resources.edit32, True)
        AddHandler b.ItemClick, AddressOf PremoBottonePOP

        b = AggiungiVocePopMenu(NT.TR("OPEN"), New Object() {"APRI"}, My.Resources.Resources.folder_open32, True)
        AddHandler b.ItemClick, AddressOf PremoBottonePOP

        b = AggiungiVocePopMenu(NT.TR("SAVE"), New Object() {"SALVA"}, My.Resources.Resources.diskette32, True)
        AddHandler b.ItemClick, AddressOf PremoBottonePOP

        b = AggiungiVocePopMenu(NT.TR("SAVEWITHNAME"), New Object() {"SALVACONNOME"}, My.Resources.Resources.diskette32, True)
        AddHandler b.ItemClick, AddressOf PremoBottonePOP


        Dim dv As New List(Of DevExpress.XtraBars.BarItem)
        ' Created with False so these two appear only inside the Settings submenu built below.
        b = AggiungiVocePopMenu("Dark mode", New Object() {"DARKMODE"}, My.Resources.Resources.night_mode32, False)
        AddHandler b.ItemClick, AddressOf PremoBottonePOP
        dv.Add(b)
        b = AggiungiVocePopMenu(NT.TR("FONT"), New Object() {"FONT"}, My.Resources.Resources.alphabet_latin32, False)
        AddHandler b.ItemClick, AddressOf PremoBottonePOP
        dv.Add(b)
        AggiungiMenuPopMenu(NT.TR("SETTINGS"), My.Resources.Resources.technical_wrench32, dv, True)


        ' Publishing is offered only when editing a row through CEditor and NT.SuperU is set.
        If Not IsNothing(CEditor) Then
            If NT.SuperU Then
                b = AggiungiVocePopMenu("Publish in Developer", New Object() {"PUBBLICAINDEVELOPER"}, My.Resources.Resources.done32, True)
                AddHandler b.ItemClick, AddressOf PremoBottonePOP
            End If
        End If


        If BottoniMenuPop.Count > 0 Then
            PM.AddItems(BottoniMenuPop.ToArray)
            ' The popup opens 5 pixels below the bottom edge of the button.
            Dim pnt As Point = SimpleButton1.PointToScreen(New System.Drawing.Point(0, SimpleButton1.Height + 5))
            PM.ShowPopup(pnt)
        End If
    End Sub

    ''' <summary>
    ''' Validation handler attached to FS.ControllaValori. It starts by assuming the values pass and
    ''' sets ValoriControllati back to False, with a message, at the first empty field, title before
    ''' description.
    ''' </summary>
    Public Sub ControllaValoriScript(ByVal F As FSceltaSuVGriglia)
        F.ValoriControllati = True
        Dim t As String = F.Valore("TITOLO")
        Dim d As String = F.Valore("DESCRIZIONE")
        If t = "" Then
            VisualizzaErrore("Insert title")
            F.ValoriControllati = False
            Exit Sub
        End If
        If d = "" Then
            VisualizzaErrore("Insert short description")
            F.ValoriControllati = False
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' One saved fragment inside FrammentiLUA, grouped by Categoria. CaricaFrammenti colours Tipo 0
    ''' light blue and every other value light cyan.
    ''' </summary>
    Friend Structure DatFrammento
        Public Categoria As String
        Public Descrizione As String
        Public Corpo As String
        Public Tipo As Integer

    End Structure
    ''' <summary>
    ''' Handles the actions menu, the right-click menu and the save prompt that FormClosing shows
    ''' through FM. It dispatches on the verb string stored in Tag(0). Any exception resets FM's
    ''' cursor and is shown as an error.
    ''' </summary>
    Public Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            Dim Verbo As String = e.Item.Tag(0)
            ' Publishing sends the prepared script with a user-entered title and description as
            ' one JSON POST. Cancelling the dialog with the X button aborts without sending.
            If Verbo = "PUBBLICAINDEVELOPER" Then
                Dim s As String = LUA.PreparaScript(RC.Text)
                If s = "" Then
                    VisualizzaErrore("There is nothing to publish")
                    Exit Sub
                End If
                Dim FS As New FSceltaSuVGriglia
                FS.Text = NT.TR("Save Script in Developer")
                FS.AggiungiRiga("Title", "TITOLO", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
                Dim r As DevExpress.XtraVerticalGrid.Rows.EditorRow = FS.AggiungiRiga("Short Description", "DESCRIZIONE", FSceltaSuVGriglia.TipoRiga.Note, Nothing)
                AddHandler FS.ControllaValori, AddressOf ControllaValoriScript
                r.Height = 100
                FS.Height = 250
                FS.Width = 600
                FS.ShowDialog()
                If FS.ChiusoConX Then Exit Sub
                FM.Cursor = Cursors.WaitCursor
                Dim tiposcript As String = "Nessuno"
                ' Each value array is matched on element 0 against the row's scripttype, and
                ' element 2 becomes the family. "Nessuno" is sent when none match.
                For Each v() As Object In NT.ListaTipiScript.Values
                    If v(0) = _Riga("scripttype") Then
                        tiposcript = v(2)
                        Exit For
                    End If
                Next
                Dim dtrasmissione As New Dictionary(Of String, Object) From {
                    {"title", FS.Valore("TITOLO")},
                    {"description", FS.Valore("DESCRIZIONE")},
                    {"gguid", _Riga("gguid")},
                    {"family", tiposcript},
                    {"sseed", LCase([Enum].GetName(GetType(CPocketSell.SuperSemi), SuperSEME))}
                    }
                ' The scripts list always holds exactly one entry. Its body is Base64 of the UTF-8
                ' bytes, and scripttype is sent as the enum name, not the number.
                Dim rqb As New List(Of Dictionary(Of String, Object))
                Dim b64 As Byte() = System.Text.Encoding.UTF8.GetBytes(s)
                Dim p As New Dictionary(Of String, Object)
                p.Add("tablename", _Riga("tablename"))
                p.Add("scriptname", _Riga("scriptname"))
                p.Add("scripttype", [Enum].GetName(GetType(CPocketSell.TipoScript), _Riga("scripttype")))
                p.Add("body", Convert.ToBase64String(b64))
                rqb.Add(p)
                dtrasmissione.Add("scripts", rqb)


                Dim comandoS As String = "https://publisher.example/developer/uploadscript"
                Dim r_s As System.Net.HttpWebRequest = NT.CreaConnessioneHTTP(comandoS)
                r_s.ContentType = "application/json"
                r_s.Method = "POST"

                Dim json_s As String = JsonConvert.SerializeObject(dtrasmissione)

                ' Content-Length is taken from the UTF-8 byte count of the JSON, not its character
                ' count, and it is set before the request stream is opened.
                Dim byteArray_s As Byte() = System.Text.Encoding.UTF8.GetBytes(json_s)
                r_s.ContentLength = byteArray_s.Length
                Dim dataStream_s As IO.Stream = r_s.GetRequestStream()
                Try
                    dataStream_s.Write(byteArray_s, 0, byteArray_s.Length)
                Finally
                    dataStream_s.Close()
                End Try
                ' A non-success HTTP status makes GetResponse throw a WebException, which the
                ' outer Catch reports after resetting the cursor. On success the body is parsed as
                ' a JSON dictionary, and the reader and response are closed in Finally blocks.
                Dim response_s As Net.HttpWebResponse = r_s.GetResponse
                Dim f_s As Dictionary(Of String, Object) = Nothing
                Try
                    Dim sr_s As New IO.StreamReader(response_s.GetResponseStream, System.Text.Encoding.Default)
                    Try
                        f_s = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(sr_s.ReadToEnd)
                    Finally
                        sr_s.Close()
                        sr_s.Dispose()
                    End Try
                Finally
                    response_s.Close()
                    response_s.Dispose()
                End Try
                response_s = Nothing
                r_s = Nothing

                FM.Cursor = Cursors.Default
                VisualizzaConferma("Script sent to server")
            ElseIf Verbo = "FONT" Then
                ' The chosen font is stored in NT.Sistema.FontLUA and applied by SettaStile before
                ' the settings are saved. If saving fails, no sync follows.
                Dim fd As New FontDialog
                fd.ShowColor = False
                fd.Font = RC.Font
                If fd.ShowDialog <> DialogResult.Cancel Then
                    NT.Sistema.FontLUA = fd.Font
                    SettaStile()
                    If Not NT.Sistema.SalvaSettaggiSO(Errore) Then
                        VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    If Not IsNothing(FM) Then
                        FM.SincronizzaSilenzioso()
                    End If
                End If
            ElseIf Verbo = "DARKMODE" Then

                ' Flips the dark-mode setting, then applies and saves it like the font choice.
                If Not NT.Sistema.DarkModeLUA Then
                    NT.Sistema.DarkModeLUA = True
                Else
                    NT.Sistema.DarkModeLUA = False
                End If
                SettaStile()
                If Not NT.Sistema.SalvaSettaggiSO(Errore) Then
                    VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not IsNothing(FM) Then
                    FM.SincronizzaSilenzioso()
                End If
            ElseIf Verbo = "AGGFRAMMENTO" Then
                Dim FS As New FSceltaSuVGriglia
                FS.Text = NT.TR("FRAGMENTS")
                FS.AggiungiRiga(NT.TR("CATEGORY"), "CATEGORIA", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
                FS.AggiungiRiga(NT.TR("DESCRIPTION"), "DESCRIZIONE", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
                FS.Height = 200
                FS.ShowDialog()
                If FS.ChiusoConX Then Exit Sub
                Dim categoria As String = FS.Valore("CATEGORIA")
                If categoria = "" Then Exit Sub
                Dim descrizione As String = FS.Valore("DESCRIZIONE")
                If descrizione = "" Then Exit Sub
                Dim xmlFrammenti As Xml.XmlDocument
                Dim RadiceFrammenti As Xml.XmlElement
                If IO.File.Exists(NT.PercorsoProgramma & "data\fragments_lua.xml") Then
                    xmlFrammenti = New Xml.XmlDocument
                    xmlFrammenti.Load(NT.PercorsoProgramma & "data\fragments_lua.xml")
                    RadiceFrammenti = xmlFrammenti.DocumentElement
                Else
                    xmlFrammenti = New Xml.XmlDocument
                    Dim xmlDecl As Xml.XmlDeclaration
                    xmlDecl = xmlFrammenti.CreateXmlDeclaration("1.0", Nothing, Nothing)
                    xmlFrammenti.AppendChild(xmlDecl)
                    RadiceFrammenti = xmlFrammenti.CreateElement("fragmentslua")
                    xmlFrammenti.AppendChild(RadiceFrammenti)
                End If
                Dim framm As Xml.XmlElement = xmlFrammenti.CreateElement("fragment")
                framm.InnerText = RC.SelectedText
                Dim c_a As Xml.XmlAttribute = xmlFrammenti.CreateAttribute("category")
                c_a.Value = categoria
                framm.Attributes.Append(c_a)
                c_a = xmlFrammenti.CreateAttribute("description")
                c_a.Value = descrizione
                framm.Attributes.Append(c_a)
                RadiceFrammenti.AppendChild(framm)
                xmlFrammenti.Save(NT.PercorsoProgramma & "data\fragments_lua.xml")
                ' The file is re-read into FrammentiLUA and the fragments panel is rebuilt so the
                ' new entry appears at once.
                CaricaFrammentiLUA()
                CaricaFrammenti()
                VisualizzaConferma(NT.TR("SAVECOMPLETE"))
            ElseIf Verbo = "CHIUDI" Then
                MODATT = False
                Me.Close()
            ElseIf Verbo = "SALVAECHIUDI" Then
                SalvaScript()
                Me.Close()
            ElseIf Verbo = "NOMESCRIPT" Then
                Dim nomescript As String = NT.CINPUT(NT.TR("SCRIPTNAME"), Me.NomeScript, False)
                If nomescript = "" Then Exit Sub
                If Not IsNothing(CEditor) Then
                    CEditor.CTabella1.VistaGriglia.BeginDataUpdate()
                    _Riga("scriptname") = nomescript
                    _Riga("NN") = True
                    CEditor.CTabella1.VistaGriglia.EndDataUpdate()
                End If
                Me.NomeScript = nomescript
                Label1.Text = Me.NomeScript
                If NomeTabella <> "" Then
                    Me.Text = "Script Lua (" & NomeTabella & ")"
                End If
            ElseIf Verbo = "APRI" Then
                Dim ofd As New OpenFileDialog
                ofd.Filter = "Script LUA (*.nios4lua;*.lua)|*.nios4lua;*.lua"
                ofd.Title = "Open LUA Script"
                ofd.CheckPathExists = True
                ofd.FileName = NT.RimpiazzaCaratteriVietati(Label1.Text) & ".nios4lua"
                Dim rs = ofd.ShowDialog()
                If ofd.FileName = "" Or rs <> DialogResult.OK Then
                    Exit Sub
                End If
                Dim sc As String = IO.File.ReadAllText(ofd.FileName)
                Dim dd As Dictionary(Of String, String) = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(NT.DECRIPTA(sc, ""))
                If Not NT.SuperU AndAlso dd("D-ONE") = 1 Then
                    VisualizzaErrore(NT.TR("NOPERVIS"))
                    Exit Sub
                End If
                If dd("D-ONE") = 1 Then
                    NavButton3.Caption = "Script D-ONE"
                Else
                    NavButton3.Caption = "NO Script D-ONE"
                End If
                Label1.Text = dd("NAME")
                RC.Text = dd("BODY")
                RC.Refresh()
                MODATT = False
                NomeFileScript = ofd.FileName
            ElseIf Verbo = "SALVACONNOME" Then
                If Not Salva("", Errore) Then
                    ' Errors whose code is E000 are not displayed.
                    If Errore.CodiceErrore <> "E000" Then VisualizzaErrore(Errore.MessaggioErrore)
                Else
                    VisualizzaConferma(NT.TR("OPSAVESCRIPT2"))
                End If
            ElseIf Verbo = "SALVA" Then
                If Not Salva(NomeFileScript, Errore) Then
                    If Errore.CodiceErrore <> "E000" Then VisualizzaErrore(Errore.MessaggioErrore)
                Else
                    VisualizzaConferma(NT.TR("OPSAVESCRIPT2"))
                End If
            End If
        Catch ex As Exception
            FM.Cursor = Cursors.Default
            VisualizzaErrore(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Path of the last opened or saved file. It is empty until one of them happens, and Salva then
    ''' shows a save dialog.
    ''' </summary>
    Private NomeFileScript As String = ""
    ''' <summary>
    ''' Writes a dictionary of D-ONE, NAME and BODY, serialised and passed through NT.CRIPTA, to the
    ''' file. Cancelling the dialog returns False without touching errore, and any exception returns
    ''' False with code E111A. Only the caption "Script D-ONE" writes 1 here; "Script [SU]" writes
    ''' 0.
    ''' </summary>
    Public Function Salva(nomefile As String, ByRef errore As CPocketSell.CErrore) As Boolean
        Try
            If nomefile = "" Then
                Dim sfd As New SaveFileDialog
                sfd.Filter = "Script LUA (*.lua)|*.lua"
                sfd.Title = "Save LUA Script"
                sfd.CheckPathExists = True
                sfd.FileName = NT.RimpiazzaCaratteriVietati(Label1.Text) & ".lua"
                Dim rs = sfd.ShowDialog()
                If sfd.FileName = "" Or rs <> DialogResult.OK Then
                    Return False
                End If
                NomeFileScript = sfd.FileName
            End If
            Dim dd As New Dictionary(Of String, String)
            If NavButton3.Caption = "Script D-ONE" Then
                dd.Add("D-ONE", 1)
            Else
                dd.Add("D-ONE", 0)
            End If

            dd.Add("NAME", Label1.Text)
            Dim sc As String = RC.Text
            ' Turns C-style inequality into Lua's operator and closes a spaced equality, so "if a
            ' != b" is saved as "if a ~= b" and "x = = 1" as "x == 1".
            sc = Replace(sc, "!=", "~=")
            sc = Replace(sc, "= =", "==")
            dd.Add("BODY", sc)
            Dim tx As String = NT.CRIPTA(JsonConvert.SerializeObject(dd), "")
            IO.File.WriteAllText(NomeFileScript, tx)
        Catch ex As Exception
            errore.CodiceErrore = "E111A"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' The editor goes in cell (0,0) of TableLayoutPanel3 and the document map in (1,0).
    ''' </summary>
    Private Sub FEditorScriptLUA_Load(sender As Object, e As EventArgs) Handles Me.Load

        RC.Margin = New Padding(0)
        TableLayoutPanel3.Controls.Add(RC, 0, 0)


        ' Replaces the field's initial marker style with a more opaque grey (alpha 100 instead of
        ' 40).
        StyleStessaParola = New FastColoredTextBoxNS.MarkerStyle(New SolidBrush(Color.FromArgb(100, Color.DarkGray)))
        ' The pattern includes the dot, so a fragment such as "output.pr" reaches
        ' CListaComandi.GetEnumerator whole and can be split on the object name.
        popmenu.SearchPattern = "[\w\.]"
        popmenu.AllowTabKey = True
        popmenu.ShowItemToolTips = True
        popmenu.Items.SetAutocompleteItems(listacomandi)
        RC.Dock = DockStyle.Fill
        RC.Paddings = New System.Windows.Forms.Padding(0, 5, 0, 0)

        mnav.Margin = New Padding(0)
        mnav.Target = RC
        mnav.BackColor = RC.BackColor
        TableLayoutPanel3.Controls.Add(mnav, 1, 0)
        mnav.Dock = DockStyle.Fill

        SettaStile()
    End Sub

    ''' <summary>
    ''' Rebuilds the font from NT.Sistema.FontLUA. Dark mode also sets custom syntax colours, while
    ''' light mode sets only the base colours and the Lua language. The document map is re-targeted
    ''' and recoloured in both cases.
    ''' </summary>
    Sub SettaStile()
        RC.Font = New System.Drawing.Font(NT.Sistema.FontLUA.Name, NT.Sistema.FontLUA.Size, NT.Sistema.FontLUA.Style)
        If NT.Sistema.DarkModeLUA Then
            RC.Language = FastColoredTextBoxNS.Language.Lua
            RC.BackColor = Color.FromArgb(30, 30, 30)
            RC.ForeColor = Color.FromArgb(212, 212, 212)
            RC.SelectionColor = Color.LightGreen
            RC.SyntaxHighlighter.CommentStyle = New TextStyle(New SolidBrush(Color.FromArgb(82, 153, 85)), Nothing, FontStyle.Italic)
            RC.SyntaxHighlighter.ClassNameStyle = New TextStyle(Brushes.Cyan, Nothing, FontStyle.Regular)
            RC.SyntaxHighlighter.StringStyle = New TextStyle(New SolidBrush(Color.FromArgb(206, 145, 91)), Nothing, FontStyle.Regular)
            RC.SyntaxHighlighter.FunctionsStyle = New TextStyle(New SolidBrush(Color.FromArgb(86, 135, 130)), Nothing, FontStyle.Regular)
            RC.SyntaxHighlighter.KeywordStyle = New TextStyle(New SolidBrush(Color.FromArgb(60, 201, 176)), Nothing, FontStyle.Regular)
            RC.SyntaxHighlighter.KeywordStyle2 = New TextStyle(New SolidBrush(Color.Cyan), Nothing, FontStyle.Regular)

            mnav.Target = RC
            mnav.BackColor = Color.FromArgb(40, 40, 40)
        Else
            RC.BackColor = Color.White
            RC.ForeColor = Color.FromArgb(255, 42, 44, 54)
            RC.SelectionColor = Color.FromArgb(60, 0, 0, 255)
            RC.Language = Language.Lua
            mnav.Target = RC
            mnav.BackColor = Color.FromArgb(255, 240, 240, 240)
        End If

        RC.Refresh()
    End Sub

    Private Sub NavButton1_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton1.ElementClick
        RC.ShowFindDialog()
    End Sub

    Private Sub NavButton5_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton5.ElementClick
        RC.ShowReplaceDialog()
    End Sub

    ''' <summary>
    ''' Ctrl+S saves to a file when there is no CEditor, asking for a name if NomeFileScript is
    ''' empty, and otherwise saves into the row through SalvaScript.
    ''' </summary>
    Private Sub RC_KeyDown(sender As Object, e As KeyEventArgs) Handles RC.KeyDown
        If e.Control Then
            If e.KeyCode = Keys.S Then
                If IsNothing(CEditor) Then
                    If Not Salva(NomeFileScript, Errore) Then
                        If Errore.CodiceErrore <> "E000" Then
                            VisualizzaErrore(Errore.MessaggioErrore)
                            Exit Sub
                        End If
                    Else
                        VisualizzaConferma(NT.TR("OPSAVESCRIPT2"))
                        Exit Sub
                    End If
                Else
                    SalvaScript()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds one glossary entry under its object group. format_insert, when present, is preferred
    ''' over format as the text to insert. Tag element 0 is 0, which PremoVoceMenu treats as a
    ''' glossary entry. The same entry is registered in the autocomplete list, and a context button
    ''' inserts the format directly.
    ''' </summary>
    Sub AggiungiMetodoLUA(Menu As AccordionControlElement, Oggetto As JObject, Metodo As JObject, CampoDescrizione As String)
        Dim e As AccordionControlElement = Menu.Elements.Add()
        e.Style = ElementStyle.Item
        e.Text = String.Format("{0}<br><size=8><color=gray>{1}", Metodo("name").ToString(), Metodo(CampoDescrizione).ToString)
        Dim format As String = ""
        If Metodo("format_insert").ToString <> "" Then
            format = Metodo("format_insert").ToString
        Else
            format = Metodo("format").ToString
        End If
        e.Tag = New Object() {0, Oggetto, Metodo, format}

        listacomandi.AggiungiComando(Oggetto("name").ToString(), Metodo("name").ToString(), Metodo(CampoDescrizione).ToString, format)
        e.Appearance.Normal.Font = New Font("Calibri", 11)
        e.Appearance.Hovered.Font = New Font("Calibri", 11)
        e.Appearance.Pressed.Font = New Font("Calibri", 11)

        Dim cb As New AccordionContextButton()
        cb.Glyph = My.Resources.Resources.fracciascript16
        cb.Tag = New Object() {Oggetto, Metodo, format}
        cb.Visibility = DevExpress.Utils.ContextItemVisibility.Auto
        e.ContextButtons.Add(cb)

        AddHandler e.Click, AddressOf PremoVoceMenu
    End Sub

    ''' <summary>
    ''' Dispatches on Tag(0): 0 for glossary entries, 2 for macros, and any other value (1 for
    ''' fragments and fields) inserts Tag(3) as it is.
    ''' </summary>
    Private Sub PremoVoceMenu(sender As Object, e As EventArgs)
        Dim CCI() As Object = CType(sender, AccordionControlElement).Tag
        If CCI(0) = 0 Then
            ' An unset BackColor has the Name "0", which means help mode is off and the format is
            ' inserted. In help mode, clicking shows the object and method help in the side column
            ' and widens it if it is hidden.
            If NavButton7.Appearance.BackColor.Name = "0" Then
                If CCI(3) <> "" Then
                    RC.InsertText(CCI(3), True)
                    RC.Focus()
                End If
            Else
                If TableLayoutPanel1.ColumnStyles(1).Width = 0 Then
                    TableLayoutPanel1.ColumnStyles(1).Width = 300
                End If
                Dim Ob As JObject = CCI(1)
                Dim Met As JObject = CCI(2)
                NT.CreaHelpLUA(Contenitore, Ob, Met, Etichetta_Oggetto, Etichetta_Metodo, ControlliHelp)
            End If
        ElseIf CCI(0) = 2 Then
            ' Asks for a start table and then an end table. Cancelling either aborts, and
            ' otherwise the generated duplication script is inserted.
            If CCI(3) = "DUPLICATABELLA" Then
                Dim tabinizio As String = NT.SceltaTabella(NT.TR("TABLE") & " (START)")
                If tabinizio = "" Then Exit Sub
                Dim tabfine As String = NT.SceltaTabella(NT.TR("TABLE") & " (END)")
                If tabfine = "" Then Exit Sub
                Dim s As String = LUA.ScriptDuplicaTabella(NT.Sistema, tabinizio, tabfine)
                RC.InsertText(s, True)
                RC.Focus()
            End If
        Else
            If CCI(3) <> "" Then
                RC.InsertText(CCI(3), True)
                RC.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' objwild holds the names that are flagged as classes for highlighting, and objuser holds
    ''' names hidden from the glossary. Each script object's UserData type can add a name to
    ''' objwild; a DataSync removes datalist from objuser so it is shown. For example, a script
    ''' exposing a CLUA.DataRow adds "datarow", while reporttable and filtertable stay hidden.
    ''' </summary>
    Public Sub CaricaOggetti(Script As CLUA.CScriptLUA)
        Dim objwild As New List(Of String)
        objwild.Add("program")
        objwild.Add("database")
        objwild.Add("utility")
        objwild.Add("output")
        objwild.Add("errorn")
        Dim objuser As New List(Of String)
        objuser.Add("datalist")
        objuser.Add("reporttable")
        objuser.Add("filtertable")

        For Each o As MoonSharp.Interpreter.DynValue In Script.Oggetti

            If TypeOf o.UserData.Object Is CLUA.DataView Then
                objwild.Add("dataview")
            ElseIf TypeOf o.UserData.Object Is CLUA.DataSync Then
                objuser.Remove("datalist")
            ElseIf TypeOf o.UserData.Object Is CLUA.TableView Then
                objwild.Add("tableview")
            ElseIf TypeOf o.UserData.Object Is CLUA.DataRow Then
                objwild.Add("datarow")
            ElseIf TypeOf o.UserData.Object Is CLUA.DataTable Then
                objwild.Add("datatable")
            ElseIf TypeOf o.UserData.Object Is CLUA.DataField Then
                objwild.Add("datafield")
            ElseIf TypeOf o.UserData.Object Is CLUA.DataUser Then
                objwild.Add("datauser")
            End If
        Next


        ' The embedded glossary JSON is parsed once and cached in NT.GlossarioComandiLUA for later
        ' calls.
        If IsNothing(NT.GlossarioComandiLUA) Then
            NT.GlossarioComandiLUA = JsonConvert.DeserializeObject(Of JObject)(My.Resources.Resources.glossario_zenrerex_lua)
        End If
        For Each Oggetto As JObject In NT.GlossarioComandiLUA("objects")
            If Not objuser.Contains(Oggetto("name").ToString()) Then
                AggiungiOggetto(Oggetto, objwild.Contains(Oggetto("name").ToString))
            End If
        Next
        ' The tables panel needs NT.Sistema, but the fragments panel is always built.
        If Not IsNothing(NT.Sistema) Then
            CaricaTabelle()
        End If
        CaricaFrammenti()
    End Sub


    ''' <summary>
    ''' Matches glossary objects by name ignoring case and adds every match as a class.
    ''' </summary>
    Public Sub AggiungiOggetto(Oggetto As String)
        If IsNothing(NT.GlossarioComandiLUA) Then
            NT.GlossarioComandiLUA = JsonConvert.DeserializeObject(Of JObject)(My.Resources.Resources.glossario_zenrerex_lua)
        End If
        For Each Obj As JObject In NT.GlossarioComandiLUA("objects")
            If LCase(Obj("name").ToString()) = LCase(Oggetto) Then
                AggiungiOggetto(Obj, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Descriptions follow NT.Lingua: it, fr and es use their own fields and any other language
    ''' uses desc_en. Methods and properties whose description is empty in that language are left
    ''' out of both the panel and autocomplete.
    ''' </summary>
    Public Sub AggiungiOggetto(Oggetto As JObject, Classe As Boolean)
        Dim selected_desc As String = "desc_it"
        If NT.Lingua = "it" Then
            selected_desc = "desc_it"
        ElseIf NT.Lingua = "fr" Then
            selected_desc = "desc_fr"
        ElseIf NT.Lingua = "es" Then
            selected_desc = "desc_es"
        Else
            selected_desc = "desc_en"
        End If

        Dim m As AccordionControlElement = AccordionControl1.Elements.Add()
        m.Style = ElementStyle.Group
        m.Text = String.Format("{0}<br><size=8><color=gray>{1}", Oggetto("name").ToString(), Oggetto(selected_desc).ToString)
        m.Tag = New Object() {Oggetto("name").ToString()}
        m.Expanded = True


        If Classe Then
            nomioggetti.Add(Oggetto("name").ToString)
        End If


        Dim metodi As JArray = Oggetto("methods")
        For Each Metodo As JObject In metodi
            If Metodo(selected_desc).ToString() <> "" Then
                AggiungiMetodoLUA(m, Oggetto, Metodo, selected_desc)
            End If
        Next

        Dim properties As JArray = Oggetto("properties")

        For Each Metodo As JObject In properties
            If Metodo(selected_desc).ToString() <> "" Then
                AggiungiMetodoLUA(m, Oggetto, Metodo, selected_desc)
            End If
        Next

    End Sub
    ''' <summary>
    ''' The panel is cleared first, so this can be called again after a fragment is added.
    ''' Categories are sorted by name, each fragment's tooltip shows its body, and the MACRO group
    ''' is always appended at the end.
    ''' </summary>
    Private Sub CaricaFrammenti()
        AccordionControl3.Elements.Clear()
        Dim lc As New List(Of String)(FrammentiLUA.Keys)
        lc.Sort()
        For Each c In lc
            Dim cat As AccordionControlElement = AccordionControl3.Elements.Add()
            cat.Style = ElementStyle.Group
            cat.Text = c
            cat.Expanded = True
            cat.Appearance.Normal.BackColor = Color.RoyalBlue
            cat.Appearance.Hovered.BackColor = Color.RoyalBlue
            cat.Appearance.Pressed.BackColor = Color.RoyalBlue

            cat.Appearance.Normal.ForeColor = Color.White
            cat.Appearance.Hovered.ForeColor = Color.White
            cat.Appearance.Pressed.ForeColor = Color.White
            For Each frm As DatFrammento In FrammentiLUA(c)
                Dim e As AccordionControlElement = cat.Elements.Add()
                e.Style = ElementStyle.Item
                e.Text = frm.Descrizione
                e.Tag = New Object() {1, "", "", frm.Corpo}
                Dim SuperTipControl As New DevExpress.Utils.SuperToolTip
                Dim toolTipItem As New DevExpress.Utils.ToolTipTitleItem()
                toolTipItem.Appearance.TextOptions.WordWrap = True
                toolTipItem.Text = frm.Corpo
                toolTipItem.Appearance.BackColor = Color.White
                SuperTipControl.Items.Add(toolTipItem)
                e.SuperTip = SuperTipControl
                If frm.Tipo = 0 Then
                    e.Appearance.Normal.BackColor = Color.LightBlue
                    e.Appearance.Pressed.BackColor = Color.LightBlue
                Else
                    e.Appearance.Normal.BackColor = Color.LightCyan
                    e.Appearance.Pressed.BackColor = Color.LightCyan
                End If

                AddHandler e.Click, AddressOf PremoVoceMenu
            Next
        Next

        Dim catmacro As AccordionControlElement = AccordionControl3.Elements.Add()
        catmacro.Style = ElementStyle.Group
        catmacro.Text = "MACRO"
        catmacro.Expanded = True
        catmacro.Appearance.Normal.BackColor = Color.RoyalBlue
        catmacro.Appearance.Hovered.BackColor = Color.RoyalBlue
        catmacro.Appearance.Pressed.BackColor = Color.RoyalBlue

        catmacro.Appearance.Normal.ForeColor = Color.White
        catmacro.Appearance.Hovered.ForeColor = Color.White
        catmacro.Appearance.Pressed.ForeColor = Color.White


        Dim em As AccordionControlElement
        em = catmacro.Elements.Add()
        em.Style = ElementStyle.Item
        em.Text = "Duplicate table"
        ' Tag element 0 is 2, which routes the click to the macro branch of PremoVoceMenu.
        em.Tag = New Object() {2, "", "", "DUPLICATABELLA"}

        Dim SuperTipControl2 As New DevExpress.Utils.SuperToolTip
        Dim toolTipItem2 As New DevExpress.Utils.ToolTipTitleItem()
        toolTipItem2.Appearance.TextOptions.WordWrap = True
        toolTipItem2.Text = "Duplicate table"
        toolTipItem2.Appearance.BackColor = Color.White
        SuperTipControl2.Items.Add(toolTipItem2)
        em.SuperTip = SuperTipControl2

        em.Appearance.Normal.BackColor = Color.MintCream
        em.Appearance.Pressed.BackColor = Color.MintCream

        AddHandler em.Click, AddressOf PremoVoceMenu

    End Sub
    ''' <summary>
    ''' ElencoTipoCampi maps a type name to an array whose element 0 is the type code. It is
    ''' inverted into code to name so field labels can show the type; two names sharing a code would
    ''' make Add throw. Tables whose names start with so_ or lo_ are skipped.
    ''' </summary>
    Private Sub CaricaTabelle()
        Dim TT As Dictionary(Of String, Object()) = DB.ElencoTipoCampi(True)
        Dim dt As New Dictionary(Of Integer, String)
        Dim lc As New List(Of String)(TT.Keys)
        For Each t In lc
            dt.Add(TT(t)(0), t)
        Next

        Dim TD As DataTable = NT.Sistema.Tabella("SELECT * FROM so_tables ORDER BY tablelabel")
        For Each rt As DataRow In TD.Rows
            If Mid(rt("tablename"), 1, 3) <> "so_" And Mid(rt("tablename"), 1, 3) <> "lo_" Then

                Dim t As AccordionControlElement = AccordionControl2.Elements.Add()
                t.Style = ElementStyle.Group
                t.Text = String.Format("{0}<br><size=9><color=gray>{1}", rt("tablelabel"), rt("tablename"))
                t.Expanded = True
                t.Appearance.Normal.BackColor = Color.Gold
                t.Appearance.Hovered.BackColor = Color.Gold
                t.Appearance.Pressed.BackColor = Color.Gold

                ' Single quotes in the table name are doubled before it is placed in the SQL text.
                Dim TCampi As DataTable = NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(CStr(rt("tablename")), "'", "''") & "' ORDER BY fieldlabel")
                For Each r As DataRow In TCampi.Rows
                    ' Button, separator and Html fields carry no data and are not listed.
                    If r("fieldtype") <> CDati.TipoCampo.Pulsante And r("fieldtype") <> CDati.TipoCampo.Separatore And r("fieldtype") <> CDati.TipoCampo.Html Then
                        Dim e As AccordionControlElement = t.Elements.Add()
                        e.Style = ElementStyle.Item
                        e.Text = String.Format("<size=10>{0}<br><size=9><color=gray>[{1}] - ({2})", r("fieldlabel"), r("fieldname"), dt(r("fieldtype")))
                        ' Clicking a field inserts its name in double quotes, so a field named
                        ' price inserts "price".
                        e.Tag = New Object() {1, "", "", """" & r("fieldname") & """"}
                        e.Appearance.Normal.BackColor = Color.LightYellow
                        e.Appearance.Pressed.BackColor = Color.LightYellow
                        AddHandler e.Click, AddressOf PremoVoceMenu
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' A node whose column 1 value is 0 is drawn in bold, and the node held in NodoAttuale gets the
    ''' focus background.
    ''' </summary>
    Private Sub AlberoN_NodeCellStyle(sender As Object, e As DevExpress.XtraTreeList.GetCustomNodeCellStyleEventArgs)
        Dim subf As Object = e.Node.GetValue(1)
        e.Appearance.BackColor = Color.White
        If subf = 0 Then
            e.Appearance.Font = New Font("Calibri", 10, FontStyle.Bold)
        End If
        If Not IsNothing(NodoAttuale) Then
            If e.Node.Equals(NodoAttuale) Then
                e.Appearance.BackColor = NT.ColoreFocusSfondoRiga
            End If
        End If
    End Sub

    ''' <summary>
    ''' Words wrapped in asterisks, such as *name*, get style 2. Each known object name gets style 3
    ''' as a whole word, ignoring case. Only the changed range is restyled.
    ''' </summary>
    Private Sub RC_TextChanged(sender As Object, e As TextChangedEventArgs) Handles RC.TextChanged
        e.ChangedRange.SetStyle(RC.Styles(2), "\*[a-z]+\*", RegexOptions.IgnoreCase)
        For Each c As String In nomioggetti
            e.ChangedRange.SetStyle(RC.Styles(3), "\b" & c & "\b", RegexOptions.IgnoreCase)
        Next
        MODATT = True
    End Sub

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        MemoEdit1.Text = ""
    End Sub

    Private Sub SimpleButton5_Click(sender As Object, e As EventArgs) Handles SimpleButton5.Click
        If Not NT.LinkRedirect("lua", Errore) Then
            VisualizzaErrore(Errore.MessaggioErrore)
        End If
    End Sub


    ''' <summary>
    ''' Autocomplete source that AutocompleteMenu enumerates each time it needs items. The
    ''' dictionary maps an object name to entries of command name, inserted suffix and full format.
    ''' </summary>
    Friend Class CListaComandi
        Implements IEnumerable(Of AutocompleteItem)

        Private menu As AutocompleteMenu
        Private tb As FastColoredTextBox

        Private comandi As New Dictionary(Of String, List(Of Object()))

        ''' <summary>
        ''' The suffix is the text between the first and second dot. For example,
        ''' "output.print(text)" gives "print(text)", but "a.b.c" gives only "b". A format with no
        ''' dot is used whole.
        ''' </summary>
        Public Sub AggiungiComando(oggetto As String, comando As String, descrizione As String, formato As String)
            If Not comandi.ContainsKey(oggetto) Then
                comandi.Add(oggetto, New List(Of Object()))
            End If
            Dim format As String = formato
            If formato.Contains(".") Then
                format = Split(formato, ".")(1)
            End If
            Dim cc() As Object = New Object() {comando, format, formato}
            comandi(oggetto).Add(cc)
        End Sub
        Public Sub New(menu As AutocompleteMenu, tb As FastColoredTextBox)
            Me.menu = menu
            Me.tb = tb
        End Sub

        ''' <summary>
        ''' Splits the current fragment at the dots. With fewer than two parts, or when the first
        ''' part is not an object name, the list is empty. For "output.pr" it lists every command of
        ''' "output", matching the key with case. Each item inserts the suffix and shows the name
        ''' and full format as its tooltip.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator(Of AutocompleteItem) Implements IEnumerable(Of AutocompleteItem).GetEnumerator

            Dim l As New List(Of AutocompleteItem)

            Dim s As String() = Strings.Split(menu.Fragment.Text, ".")

            If s.Length < 2 Then
                Return l.AsEnumerable.GetEnumerator
            End If



            If Not comandi.ContainsKey(s(0)) Then
                Return l.AsEnumerable.GetEnumerator
            End If
            For Each comando() As Object In comandi(s(0))
                l.Add(New MethodAutocompleteItem(comando(1)) With {.ToolTipTitle = comando(0), .ToolTipText = comando(2)})
            Next
            Return l.AsEnumerable.GetEnumerator 'cerco solo il suffisso(vedi pattern AutoCompleteItems.SearchPattern)

        End Function

        Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator

            Return GetEnumerator()

        End Function
    End Class

    ''' <summary>
    ''' A scaled map of RC beside the editor, placed in Load and recoloured by SettaStile.
    ''' </summary>
    Private mnav As New DocumentMap


    ''' <summary>
    ''' Prompts only when there are unsaved changes, FM exists and the save button is enabled. The
    ''' yes and no choices go into FM's popup and this close is cancelled. The chosen verb then
    ''' closes the form again with MODATT cleared or saved.
    ''' </summary>
    Private Sub FEditorScriptLUA_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If MODATT Then
            If Not IsNothing(FM) Then
                If SimpleButton2.Enabled Then
                    FM.ResettaPopMenu()
                    FM.AggiungiTestoPopMenu(NT.TR("SAVE?"), My.Resources.Resources.diskette32, True)
                    Dim b As DevExpress.XtraBars.BarItem
                    b = FM.AggiungiVocePopMenu(NT.TR("YES"), New Object() {"SALVAECHIUDI"}, My.Resources.Resources.checkmark32, True)
                    AddHandler b.ItemClick, AddressOf PremoBottonePOP

                    b = FM.AggiungiVocePopMenu(NT.TR("NO"), New Object() {"CHIUDI"}, My.Resources.Resources.close32, True)
                    AddHandler b.ItemClick, AddressOf PremoBottonePOP


                    FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                    FM.PM.ShowPopup(Control.MousePosition)
                    e.Cancel = True
                End If

            End If
        End If
    End Sub

    Private Sub RC_TextChangedDelayed(sender As Object, e As TextChangedEventArgs) Handles RC.TextChangedDelayed
        RC.Range.ClearFoldingMarkers()
        Dim prev_s As Object
        Dim start_s As Object
        Try
            For iLine = 0 To RC.LinesCount - 1
                Dim CC As Object = RC(iLine)
                Dim cq As Object = CC.StartSpacesCount
                If cq <> CC.Count Then
                    If start_s IsNot Nothing AndAlso prev_s < cq Then
                        RC.Item(start_s).FoldingStartMarker = "m" & prev_s.ToString
                    ElseIf prev_s > cq Then
                        RC.Item(start_s).FoldingEndMarker = "m" & cq.ToString
                    End If
                    prev_s = cq
                    start_s = iLine
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Marker style for other occurrences of the selected word; Load replaces it with a more opaque
    ''' one.
    ''' </summary>
    Dim StyleStessaParola As New MarkerStyle(New SolidBrush(Color.FromArgb(40, Color.DarkGray)))

    Private Sub RC_SelectionChangedDelayed(sender As Object, e As EventArgs) Handles RC.SelectionChangedDelayed
        'clear previous highlighting
        RC.VisibleRange.ClearStyle(StyleStessaParola)
        'is user selected some fragment of text?
        If RC.Selection.IsEmpty = False Then
            'get selected text (ert allow only words)
            Dim text As String = RC.Selection.GetFragment("\w").text
            ' A selection made only of non-word characters gives an empty fragment and stops here.
            If text.Length = 0 Then Return
            'find ranges for selected word
            Dim ranges As Range() = RC.VisibleRange.GetRanges(text).ToArray()
            'do highlighting
            If ranges.Length > 1 Then
                For Each r In ranges
                    r.SetStyle(StyleStessaParola)
                Next
            End If

        End If
    End Sub


    ''' <summary>
    ''' Right-clicking with text selected offers only Add fragment, which the AGGFRAMMENTO verb
    ''' handles.
    ''' </summary>
    Private Sub RC_MouseDown(sender As Object, e As MouseEventArgs) Handles RC.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If RC.SelectedText <> "" Then
                ResettaPopMenu()
                Dim b As DevExpress.XtraBars.BarItem
                b = AggiungiVocePopMenu(NT.TR("ADDFRAGMENT"), New Object() {"AGGFRAMMENTO"}, My.Resources.Resources.coding32, True)
                AddHandler b.ItemClick, AddressOf PremoBottonePOP

                If BottoniMenuPop.Count > 0 Then
                    PM.AddItems(BottoniMenuPop.ToArray)
                    PM.ShowPopup(System.Windows.Forms.Cursor.Position)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs once the form is visible, so RC is already placed by Load when aggiorna fills it.
    ''' </summary>
    Private Sub FEditorScriptLUA_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If _ScriptPartenza <> "" Then
            aggiorna()
        End If
    End Sub

    ''' <summary>
    ''' Str puts a leading space before a non-negative number, so the colour value is inserted with
    ''' a space in front.
    ''' </summary>
    Private Sub NavButton6_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton6.ElementClick
        Dim SelezioneColore = New ColorDialog()
        If SelezioneColore.ShowDialog <> DialogResult.Cancel Then
            RC.InsertText(Str(NT.COLORE(SelezioneColore.Color)), True)
        End If
    End Sub

    Private Sub NavButton8_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton8.ElementClick
        TableLayoutPanel1.ColumnStyles(1).Width = 0
    End Sub


    ''' <summary>
    ''' The context button's Tag holds object, method and format, and only the format is used: it is
    ''' inserted when non-empty.
    ''' </summary>
    Private Sub AccordionControl1_ContextButtonClick(sender As Object, e As DevExpress.Utils.ContextItemClickEventArgs) Handles AccordionControl1.ContextButtonClick
        Dim dd As JObject = e.Item.Tag(0)
        Dim ddm As JObject = e.Item.Tag(1)
        Dim ddf As String = e.Item.Tag(2)
        If ddf <> "" Then
            RC.InsertText(ddf, True)
            RC.Focus()
        End If
    End Sub

    ''' <summary>
    ''' DarkGray means help mode is on and the help column is shown at 300. Clearing the colour
    ''' turns it off and hides the column. PremoVoceMenu checks this colour to choose between
    ''' inserting and showing help.
    ''' </summary>
    Private Sub NavButton7_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton7.ElementClick
        If NavButton7.Appearance.BackColor = Color.DarkGray Then
            NavButton7.Appearance.BackColor = Nothing
            TableLayoutPanel1.ColumnStyles(1).Width = 0
        Else
            NavButton7.Appearance.BackColor = Color.DarkGray
            TableLayoutPanel1.ColumnStyles(1).Width = 300
        End If

    End Sub
End Class
