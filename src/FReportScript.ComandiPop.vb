' Runs the report script editor's popup commands and fills its side menus and editor styling.
' PremoBottonePOP branches on the command string in the clicked item's Tag(0). Its commands
' publish the scripts as JSON to a developer endpoint, close or save the form, manage the action
' tabs, rename the report, and change the editor font or dark mode. CaricaTabelle and
' CaricaFrammenti fill three accordion controls each with table fields and Lua snippets. Every
' item they add gets a Tag object array and PremoVoceMenu as its click handler. SettaStile applies
' the shared font and theme to the three fixed editors and to every action editor in ListaAzioni,
' and the font and dark mode commands call it before saving the settings.
Imports FastColoredTextBoxNS
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json
Imports DevExpress.XtraVerticalGrid.Rows

Partial Friend Class FReportScript
    Inherits DevExpress.XtraEditors.XtraForm

    Sub PremoBottonePOP(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        ' One Catch covers every command: it resets the main form cursor and shows the message, so
        ' a failure during publishing does not leave the wait cursor showing.
        Try

            Dim VOCEDC As Object = e.Item.Tag(0)

            If VOCEDC = "PUBBLICAINDEVELOPER" Then

                ' Both main scripts pass through PreparaScript first, and publishing stops only
                ' when both results are empty, so a single empty script is still sent with an
                ' empty body.
                Dim SCRINT As String = MMain.LUA.PreparaScript(RC1.Text)
                Dim SCREXE As String = MMain.LUA.PreparaScript(RC2.Text)

                If SCRINT = "" And SCREXE = "" Then
                    VisualizzaErrore("There is nothing to publish")
                    Exit Sub
                End If

                ' The dialog asks for a title, prefilled from Label1, and a description.
                ' ControllaValoriScript is attached before ShowDialog so it can check values while
                ' the dialog is open.
                Dim FM As New FSceltaSuVGriglia
                FM.Text = MMain.NT.TR("Save Script in Developer")
                FM.AggiungiRiga("Title", "TITOLO", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
                Dim rr As EditorRow = FM.AggiungiRiga("Short Description", "DESCRIZIONE", FSceltaSuVGriglia.TipoRiga.Note, Nothing)
                AddHandler FM.ControllaValori, AddressOf ControllaValoriScript
                FM.Valore("TITOLO") = Label1.Text
                rr.Height = 100
                FM.Height = 250
                FM.Width = 600
                FM.ShowDialog()

                ' Closing the dialog with the X ends the command before the cursor changes or any
                ' request is made.
                If FM.ChiusoConX = True Then Exit Sub

                MMain.FM.Cursor = Cursors.WaitCursor

                ' Record is the root of the JSON payload: gguid comes from the current report row,
                ' family is always "Report", and sseed is the lowercase name of the current
                ' SuperSEME enum value.
                Dim Record As New Dictionary(Of String, Object)
                Record.Add("title", FM.Valore("TITOLO"))
                Record.Add("description", FM.Valore("DESCRIZIONE"))
                Record.Add("gguid", _riga("gguid"))
                Record.Add("family", "Report")
                Record.Add("sseed", LCase([Enum].GetName(GetType(CPocketSell.SuperSemi), MMain.SuperSEME)))

                ' gg gets one dictionary per script in a fixed order: interface, processing, then
                ' each action in ListaAzioni order.
                Dim gg As New Generic.List(Of Dictionary(Of String, Object))
                Dim dd As Dictionary(Of String, Object)
                Dim cc As Byte()

                dd = New Dictionary(Of String, Object)
                ' Each body is the UTF-8 bytes of the prepared script encoded as Base64; for
                ' example "a=1" is sent as "YT0x".
                cc = System.Text.Encoding.UTF8.GetBytes(SCRINT)
                dd.Add("tablename", "")
                dd.Add("scriptname", "Script interfaccia report")
                dd.Add("scripttype", "Interfaccia report")
                dd.Add("body", Convert.ToBase64String(cc))
                gg.Add(dd)

                dd = New Dictionary(Of String, Object)
                cc = System.Text.Encoding.UTF8.GetBytes(SCREXE)
                dd.Add("tablename", "")
                dd.Add("scriptname", "Script elaborazione report")
                dd.Add("scripttype", "Elaborazione report")
                dd.Add("body", Convert.ToBase64String(cc))
                gg.Add(dd)

                ' Action scripts are named after their tab caption, so renaming a tab changes the
                ' scriptname sent for it.
                For Each az As CReportScriptAZ In ListaAzioni
                    dd = New Dictionary(Of String, Object)
                    cc = System.Text.Encoding.UTF8.GetBytes(MMain.LUA.PreparaScript(az.RC.Text))
                    dd.Add("tablename", "")
                    dd.Add("scriptname", az.Pagina.Text)
                    dd.Add("scripttype", "Azione report")
                    dd.Add("body", Convert.ToBase64String(cc))
                    gg.Add(dd)

                Next

                Record.Add("scripts", gg)

                ' ContentLength is set from the UTF-8 byte count rather than the string length, so
                ' non-ASCII characters in titles or scripts are counted as the bytes actually
                ' written.
                Dim WR As HttpWebRequest = MMain.NT.CreaConnessioneHTTP("https://app.example/developer/uploadscript")
                WR.ContentType = "application/json"
                WR.Method = "POST"
                Dim sDati As String = JsonConvert.SerializeObject(Record)
                Dim bodyBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(sDati)
                WR.ContentLength = bodyBytes.Length
                ' The request stream must be written and closed before GetResponse, which sends
                ' the body and waits for the reply.
                Dim saveStream As System.IO.Stream = WR.GetRequestStream()
                saveStream.Write(bodyBytes, 0, bodyBytes.Length)
                saveStream.Close()

                ' An HTTP error status makes GetResponse throw a WebException, which ends up in
                ' the outer Catch before the confirmation is shown.
                Dim respo As HttpWebResponse = WR.GetResponse
                Dim sr As StreamReader = Nothing
                Dim TH As Dictionary(Of String, Object)
                Try
                    ' The reply is decoded with Encoding.Default and parsed as a string-keyed
                    ' dictionary; the Finally closes the reader and response even when parsing
                    ' throws.
                    sr = New StreamReader(respo.GetResponseStream(), System.Text.Encoding.Default)
                    TH = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(sr.ReadToEnd())
                Finally
                    If sr IsNot Nothing Then sr.Close()
                    respo.Close()
                End Try

                sr.Dispose()
                respo.Dispose()
                respo = Nothing

                MMain.FM.Cursor = Cursors.Default

                ' The confirmation is reached only after the whole request and reply succeeded.
                VisualizzaConferma("Report script sent to server")

            ElseIf VOCEDC = "CHIUDI" Then
                ' CHIUDI clears MODATT and closes, while SALVAECHIUDI below calls SalvaReport
                ' before closing.
                MODATT = False
                Me.Close()
            ElseIf VOCEDC = "SALVAECHIUDI" Then
                SalvaReport()
                Me.Close()
            ElseIf VOCEDC = "RIMUOVIAZIONE" Then

                ' The question names the selected tab; answering No leaves both ListaAzioni and
                ' the tabs untouched.
                If MMain.NT.CBOX(MMain.NT.TR("ELIMINATES?") & " (" & XtraTabControl1.SelectedTabPage.Text & ")", FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Exit Sub

                ' Finds the action whose Pagina is the selected tab. Exit For follows Remove at
                ' once, so the loop never moves on over the changed list.
                For Each az As CReportScriptAZ In ListaAzioni
                    If XtraTabControl1.SelectedTabPage.Equals(az.Pagina) Then
                        ListaAzioni.Remove(az)
                        Exit For
                    End If
                Next

                XtraTabControl1.TabPages.Remove(XtraTabControl1.SelectedTabPage)
            ElseIf VOCEDC = "RINOMINAAZIONE" Then
                ' The current caption is offered as the default, and an empty answer keeps it.
                Dim NM As String = MMain.NT.CINPUT(MMain.NT.TR("ACTION"), XtraTabControl1.SelectedTabPage.Text, False)
                If NM = "" Then Exit Sub
                XtraTabControl1.SelectedTabPage.Text = NM
            ElseIf VOCEDC = "AZIONESCRIPT" Then
                ' Tag(1) carries the argument that AzioneScript receives.
                CReportScript1.AzioneScript(e.Item.Tag(1))


            ElseIf VOCEDC = "AGGIUNGIAZIONE" Then
                ' XtraTabPage4 and XtraTabPage3 are taken out and re-added around AggiungiAzione.
                ' Any tab it appends therefore lands before them, and they stay last with Page4
                ' ahead of Page3.
                Dim NM As String = MMain.NT.CINPUT(MMain.NT.TR("NAMEACTION"), MMain.NT.TR("ACTION"), False)
                If NM = "" Then Exit Sub
                XtraTabControl1.TabPages.Remove(XtraTabPage3)
                XtraTabControl1.TabPages.Remove(XtraTabPage4)
                AggiungiAzione(NM, "")
                XtraTabControl1.TabPages.Add(XtraTabPage4)
                XtraTabControl1.TabPages.Add(XtraTabPage3)

            ElseIf VOCEDC = "NOMEREPORT" Then
                Dim NUOVONOME As String = MMain.NT.CINPUT(MMain.NT.TR("NAME"), Label1.Text, False)
                If NUOVONOME = "" Then Exit Sub
                Label1.Text = NUOVONOME

            ElseIf VOCEDC = "FONT" Then
                ' The dialog starts from RC1's current font, and any result other than Cancel is
                ' accepted.
                Dim FD As New FontDialog
                FD.ShowColor = False
                FD.Font = RC1.Font

                If FD.ShowDialog <> DialogResult.Cancel Then

                    ' The order is: store the font in the system settings, restyle every editor
                    ' through SettaStile, then persist. If saving fails, the editors keep the new
                    ' font, the error is shown and the main form is not synchronized.
                    MMain.NT.Sistema.FontLUA = FD.Font

                    SettaStile()

                    If MMain.NT.Sistema.SalvaSettaggiSO(MMain.Errore) = False Then
                        VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    ' The main form is synchronized only when it exists.
                    If Not IsNothing(MMain.FM) Then
                        MMain.FM.SincronizzaSilenzioso()
                    End If

                End If

            ElseIf VOCEDC = "DARKMODE" Then
                ' Flips DarkModeLUA, then follows the same restyle, save and sync sequence as the
                ' font command.
                If MMain.NT.Sistema.DarkModeLUA = False Then
                    MMain.NT.Sistema.DarkModeLUA = True
                Else
                    MMain.NT.Sistema.DarkModeLUA = False
                End If

                SettaStile()

                If MMain.NT.Sistema.SalvaSettaggiSO(MMain.Errore) = False Then
                    VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                If Not IsNothing(MMain.FM) Then
                    MMain.FM.SincronizzaSilenzioso()
                End If
            End If
        Catch ex As Exception
            MMain.FM.Cursor = Cursors.Default
            VisualizzaErrore(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the "reportlua" link through LinkRedirect and shows the error text when it returns
    ''' False.
    ''' </summary>
    Private Sub SimpleButton5_Click(sender As Object, e As EventArgs) Handles SimpleButton5.Click
        If MMain.NT.LinkRedirect("reportlua", MMain.Errore) = False Then
            VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Builds the same table tree in AccordionControl4, 7 and 9: one gold group per table from
    ''' so_tables, ordered by label, holding its fields. In DebugMode no groups are added.
    ''' </summary>
    Private Sub CaricaTabelle()
        ' TP inverts ElencoTipoCampi into numeric type code (element 0 of each entry) → type name,
        ' for field captions. Two names sharing a code would make Add throw.
        Dim eET As Dictionary(Of String, Object()) = MMain.DB.ElencoTipoCampi(True)
        Dim TP As New Dictionary(Of Integer, String)
        Dim CHIAVI As New Generic.List(Of String)(eET.Keys)
        For Each NT As String In CHIAVI
            TP.Add(eET(NT)(0), NT)
        Next

        Dim TB As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_tables ORDER BY tablelabel")

        For T As Integer = 1 To 3
            Dim Menu As DevExpress.XtraBars.Navigation.AccordionControl = Nothing
            If T = 1 Then
                Menu = AccordionControl4
            ElseIf T = 2 Then
                Menu = AccordionControl7
            ElseIf T = 3 Then
                Menu = AccordionControl9
            End If

            If MMain.DebugMode = False Then

                For Each PR As DataRow In TB.Rows

                    ' Mid(…, 1, 3) takes the first three characters, so tables whose names start
                    ' with "so_" or "lo_" are left out of the menu.
                    If Mid(PR.Item("tablename"), 1, 3) <> "so_" And Mid(PR.Item("tablename"), 1, 3) <> "lo_" Then
                        Dim VC As DevExpress.XtraBars.Navigation.AccordionControlElement = Menu.Elements.Add()
                        VC.Style = DevExpress.XtraBars.Navigation.ElementStyle.Group
                        VC.Text = String.Format("{0}<br><size=9><color=gray>{1}", PR.Item("tablelabel"), PR.Item("tablename"))
                        VC.Expanded = True

                        VC.Appearance.Normal.BackColor = Color.Gold
                        VC.Appearance.Hovered.BackColor = Color.Gold
                        VC.Appearance.Pressed.BackColor = Color.Gold


                        ' Single quotes in the table name are doubled before it goes into the SQL
                        ' string literal.
                        Dim TF As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(PR.Item("tablename").ToString(), "'", "''") & "' ORDER BY fieldlabel")

                        For Each FL As DataRow In TF.Rows
                            ' Fields of type Pulsante, Separatore and Html get no menu item.
                            If FL("fieldtype") <> CDati.TipoCampo.Pulsante And FL("fieldtype") <> CDati.TipoCampo.Separatore And FL("fieldtype") <> CDati.TipoCampo.Html Then

                                Dim VR As DevExpress.XtraBars.Navigation.AccordionControlElement = VC.Elements.Add()
                                VR.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
                                ' The caption uses DevExpress HTML-like tags: the label, then a
                                ' gray line such as "[qty] - (type name)".
                                VR.Text = String.Format("<size=10>{0}<br><size=9><color=gray>[{1}] - ({2})", FL.Item("fieldlabel"), FL.Item("fieldname"), TP(FL("fieldtype")))
                                ' The Tag layout is {1, "", "", text}, and Tag(3) here is the
                                ' field name wrapped in double quotes, so qty becomes "qty".
                                ' Snippet items use the same layout, while the macro item starts
                                ' with 2.
                                VR.Tag = New Object() {1, "", "", Chr(34) & FL.Item("fieldname") & Chr(34)}
                                VR.Appearance.Normal.BackColor = Color.LightYellow
                                VR.Appearance.Pressed.BackColor = Color.LightYellow
                                AddHandler VR.Click, AddressOf PremoVoceMenu

                            End If
                        Next
                    End If
                Next

            End If
        Next
    End Sub


    ''' <summary>
    ''' Rebuilds AccordionControl5, 8 and 10 from scratch each call. Snippet categories come first
    ''' in sorted order as blue groups, followed by a fixed MACRO group.
    ''' </summary>
    Private Sub CaricaFrammenti()

        For TP As Integer = 1 To 3
            Dim AC As DevExpress.XtraBars.Navigation.AccordionControl

            If TP = 1 Then
                AC = AccordionControl5
            ElseIf TP = 2 Then
                AC = AccordionControl8
            Else
                AC = AccordionControl10
            End If
            AC.Elements.Clear()

            ' Category names are sorted, while the snippets inside a category keep the order
            ' stored in FrammentiLUA.
            Dim CT0 As New Generic.List(Of String)(MMain.FrammentiLUA.Keys)
            CT0.Sort()

            For Each Cat As String In CT0
                Dim Categ As DevExpress.XtraBars.Navigation.AccordionControlElement = AC.Elements.Add()
                Categ.Style = DevExpress.XtraBars.Navigation.ElementStyle.Group
                Categ.Text = Cat
                Categ.Expanded = True

                Categ.Appearance.Normal.BackColor = Color.RoyalBlue
                Categ.Appearance.Hovered.BackColor = Color.RoyalBlue
                Categ.Appearance.Pressed.BackColor = Color.RoyalBlue
                Categ.Appearance.Normal.ForeColor = Color.White
                Categ.Appearance.Hovered.ForeColor = Color.White
                Categ.Appearance.Pressed.ForeColor = Color.White

                For Each LF As FEditorScriptLUA.DatFrammento In MMain.FrammentiLUA(Cat)
                    Dim VR As DevExpress.XtraBars.Navigation.AccordionControlElement = Categ.Elements.Add()
                    VR.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
                    VR.Text = LF.Descrizione
                    ' Tag(3) holds the snippet body, and the tooltip shows the same body with word
                    ' wrap so long snippets stay readable.
                    VR.Tag = New Object() {1, "", "", LF.Corpo}
                    Dim vx As New DevExpress.Utils.SuperToolTip
                    Dim ti As New DevExpress.Utils.ToolTipTitleItem()
                    ti.Appearance.TextOptions.WordWrap = True
                    ti.Text = LF.Corpo
                    ti.Appearance.BackColor = Color.White
                    vx.Items.Add(ti)
                    VR.SuperTip = vx


                    ' Snippets with Tipo 0 are light blue and all other Tipo values are light
                    ' cyan, so the two kinds can be told apart in the list.
                    If LF.Tipo = 0 Then
                        VR.Appearance.Normal.BackColor = Color.LightBlue
                        VR.Appearance.Pressed.BackColor = Color.LightBlue
                    Else
                        VR.Appearance.Normal.BackColor = Color.LightCyan
                        VR.Appearance.Pressed.BackColor = Color.LightCyan
                    End If

                    AddHandler VR.Click, AddressOf PremoVoceMenu

                Next

            Next

            ' The MACRO group is added after the category loop, so it always comes last in each
            ' accordion.
            Dim FF As DevExpress.XtraBars.Navigation.AccordionControlElement = AC.Elements.Add()
            FF.Style = DevExpress.XtraBars.Navigation.ElementStyle.Group
            FF.Text = "MACRO"
            FF.Expanded = True

            FF.Appearance.Normal.BackColor = Color.RoyalBlue
            FF.Appearance.Hovered.BackColor = Color.RoyalBlue
            FF.Appearance.Pressed.BackColor = Color.RoyalBlue
            FF.Appearance.Normal.ForeColor = Color.White
            FF.Appearance.Hovered.ForeColor = Color.White
            FF.Appearance.Pressed.ForeColor = Color.White

            Dim RPP3 As DevExpress.XtraBars.Navigation.AccordionControlElement = FF.Elements.Add()
            RPP3.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
            RPP3.Text = "Duplicate table"
            ' The macro item's Tag starts with 2 instead of 1, and Tag(3) holds the command word
            ' DUPLICATABELLA rather than text.
            RPP3.Tag = New Object() {2, "", "", "DUPLICATABELLA"}
            Dim vx0 As New DevExpress.Utils.SuperToolTip
            Dim ti0 As New DevExpress.Utils.ToolTipTitleItem()
            ti0.Appearance.TextOptions.WordWrap = True
            ti0.Text = "Duplicate table"
            ti0.Appearance.BackColor = Color.White
            vx0.Items.Add(ti0)
            RPP3.SuperTip = vx0
            RPP3.Appearance.Normal.BackColor = Color.MintCream
            RPP3.Appearance.Pressed.BackColor = Color.MintCream
            AddHandler RPP3.Click, AddressOf PremoVoceMenu

        Next

    End Sub


    ''' <summary>
    ''' Applies the font and theme from the system settings to RC1–RC3, paired with mnav1–mnav3, and
    ''' then to each action editor. A new Font is built from name, size and style, so every editor
    ''' gets its own instance.
    ''' </summary>
    Sub SettaStile()

        Dim RC As FastColoredTextBox = Nothing
        Dim mnav As DocumentMap = Nothing

        For i = 1 To 3
            If i = 1 Then
                RC = RC1
                mnav = mnav1
            ElseIf i = 2 Then
                RC = RC2
                mnav = mnav2
            Else
                RC = RC3
                mnav = mnav3
            End If

            RC.Font = New Font(MMain.NT.Sistema.FontLUA.Name, MMain.NT.Sistema.FontLUA.Size, MMain.NT.Sistema.FontLUA.Style)


            ' The dark branch sets a dark background and its own TextStyle for each syntax
            ' category. The light branch sets only the base colors and the Lua language.
            If MMain.NT.Sistema.DarkModeLUA = True Then
                RC.Language = Language.Lua

                ' Colori base
                RC.BackColor = Color.FromArgb(30, 30, 30)
                RC.ForeColor = Color.FromArgb(212, 212, 212)
                RC.SelectionColor = Color.LightGreen

                ' Definizione stili
                RC.SyntaxHighlighter.CommentStyle = New TextStyle(New SolidBrush(Color.FromArgb(82, 153, 85)), Nothing, FontStyle.Italic)
                RC.SyntaxHighlighter.ClassNameStyle = New TextStyle(Brushes.Cyan, Nothing, FontStyle.Regular)
                RC.SyntaxHighlighter.StringStyle = New TextStyle(New SolidBrush(Color.FromArgb(206, 145, 91)), Nothing, FontStyle.Regular)
                RC.SyntaxHighlighter.FunctionsStyle = New TextStyle(New SolidBrush(Color.FromArgb(86, 135, 130)), Nothing, FontStyle.Regular)
                RC.SyntaxHighlighter.KeywordStyle = New TextStyle(New SolidBrush(Color.FromArgb(60, 201, 176)), Nothing, FontStyle.Regular)        'turchese
                RC.SyntaxHighlighter.KeywordStyle2 = New TextStyle(New SolidBrush(Color.Cyan), Nothing, FontStyle.Regular)

                ' Pointing the document map at the editor makes the map show and scroll that
                ' editor's text.
                mnav.Target = RC
                mnav.BackColor = Color.FromArgb(40, 40, 40)

            Else
                RC.BackColor = Color.White
                ' These colors carry an explicit alpha: text is opaque (255), while the selection
                ' uses alpha 60 so selected text stays visible under the blue.
                RC.ForeColor = Color.FromArgb(255, 42, 44, 54)
                RC.SelectionColor = Color.FromArgb(60, 0, 0, 255)
                RC.Language = Language.Lua

                mnav.Target = RC
                mnav.BackColor = Color.FromArgb(255, 240, 240, 240)

            End If
            ' Update and Refresh force a repaint so the new font and colors show at once.
            RC.Update()
            RC.Refresh()
        Next

        ' Action editors repeat the fixed editors' settings branch for branch, so a style change
        ' made above must be repeated here to keep all tabs consistent.
        For Each az As CReportScriptAZ In ListaAzioni

            az.RC.Font = New Font(MMain.NT.Sistema.FontLUA.Name, MMain.NT.Sistema.FontLUA.Size, MMain.NT.Sistema.FontLUA.Style)


            If MMain.NT.Sistema.DarkModeLUA = True Then
                az.RC.Language = Language.Lua

                ' Colori base
                az.RC.BackColor = Color.FromArgb(30, 30, 30)
                az.RC.ForeColor = Color.FromArgb(212, 212, 212)
                az.RC.SelectionColor = Color.LightGreen

                ' Definizione stili
                az.RC.SyntaxHighlighter.CommentStyle = New TextStyle(New SolidBrush(Color.FromArgb(82, 153, 85)), Nothing, FontStyle.Italic)
                az.RC.SyntaxHighlighter.ClassNameStyle = New TextStyle(Brushes.Cyan, Nothing, FontStyle.Regular)
                az.RC.SyntaxHighlighter.StringStyle = New TextStyle(New SolidBrush(Color.FromArgb(206, 145, 91)), Nothing, FontStyle.Regular)
                az.RC.SyntaxHighlighter.FunctionsStyle = New TextStyle(New SolidBrush(Color.FromArgb(86, 135, 130)), Nothing, FontStyle.Regular)
                az.RC.SyntaxHighlighter.KeywordStyle = New TextStyle(New SolidBrush(Color.FromArgb(60, 201, 176)), Nothing, FontStyle.Regular)        'turchese
                az.RC.SyntaxHighlighter.KeywordStyle2 = New TextStyle(New SolidBrush(Color.Cyan), Nothing, FontStyle.Regular)

                az.mnav.Target = az.RC
                az.mnav.BackColor = Color.FromArgb(40, 40, 40)

            Else
                az.RC.BackColor = Color.White
                az.RC.ForeColor = Color.FromArgb(255, 42, 44, 54)
                az.RC.SelectionColor = Color.FromArgb(60, 0, 0, 255)
                az.RC.Language = Language.Lua

                az.mnav.Target = az.RC
                az.mnav.BackColor = Color.FromArgb(255, 240, 240, 240)
            End If
            az.RC.Update()
            az.RC.Refresh()

        Next
    End Sub

End Class
