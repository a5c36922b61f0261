' Shows a panel of clickable buttons described by the BUTTONS array in Parametri, lays them out in
' rows, and lets the user edit that array in a dialog. AggiornaDati creates the SimpleButtons once
' from the JSON and afterwards only calls AllineaPulsanti, which the Resize handler also calls.
' Each button's Tag carries its JSON object plus its row number: PremutoBottone reads the object
' to run its ACTIONS, and AllineaPulsanti rewrites the row. ImpostaParametri round-trips BUTTONS
' through the dialog's table, disposes the old buttons, saves the dashboard and calls AggiornaDati
' again, so the emptied list forces a rebuild.
Imports System.Runtime.InteropServices.ComTypes
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Friend Class CDPulsanti
    Implements IWidget
    ''' <summary>
    ''' Buttons in BUTTONS order, which is also their left-to-right, top-to-bottom placement order;
    ''' an empty list tells AggiornaDati to build them.
    ''' </summary>
    Private ListaPulsanti As New List(Of SimpleButton)
    ''' <summary>
    ''' Top of the first row; nothing in this class changes it from 0.
    ''' </summary>
    Dim ValoreInizio As Single = 0
    Dim ValoreY As Single = 0

    Public Property VisualizzaBordo As Boolean Implements IWidget.VisualizzaBordo
        Get
            ' Reports True only for the Default style, so any other border style reads as no
            ' border.
            If PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default Then Return True Else Return False
        End Get
        Set(value As Boolean)
            ' Turning the border off also paints this control and Panel1 with NT.ColoreSfondo;
            ' turning it back on leaves those colours unchanged.
            If value Then
                PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default
            Else
                PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
                Me.BackColor = NT.ColoreSfondo
                Panel1.BackColor = NT.ColoreSfondo
            End If
        End Set
    End Property


    Private Sub PremutoBottone(sender As Object, e As EventArgs)
        Dim Pulsante As SimpleButton = CType(sender, SimpleButton)
        ' Tag(0) is the button's JSON object set in AggiornaDati; its ACTIONS array is passed on
        ' as is, with Nothing as the first argument.
        Dim ListaAzioni As JArray = Pulsante.Tag(0)("ACTIONS")
        NT.PulsanteAzioniPulsante(Nothing, ListaAzioni)
    End Sub

    ''' <summary>
    ''' Places every button in rows across Panel1's width, records each button's row in Tag(1),
    ''' splits Panel1's height evenly among the rows, then trims edges so neighbouring buttons and
    ''' rows are 10 pixels apart while the outer edges stay flush with the panel.
    ''' </summary>
    Private Sub AllineaPulsanti()
        Try
            Panel1.SuspendLayout()
            Dim LeftInizio As Single = Panel1.Width
            Dim TopInizio As Single = ValoreInizio
            Dim numerorighe As Integer = 1
            Dim ListaPermuraRighe As New Dictionary(Of Integer, List(Of SimpleButton))
            Dim PosizioneLeft As Single = LeftInizio
            ' Exit Sub inside Try still runs Finally, so ResumeLayout always balances the
            ' SuspendLayout above.
            If PosizioneLeft < 0 Then Exit Sub
            ' This provisional row height only counts rows; the second pass replaces every height.
            Dim Altezza As Integer = AltezzaControlloStandard 'Panel1.Height / 2
            Dim LeftRiga As Single = 0
            Dim Posizione As Single = 0
            Dim Larghezza As Single = 0
            For Each c As SimpleButton In ListaPulsanti
                Dim l As Integer = CType(CType(c.Tag(0), JObject)("L"), Integer)
                ' There is no Case Else, so an L outside 1 to 4 keeps the previous button's width,
                ' and 0 for the first button.
                Select Case l
                    Case 1
                        Larghezza = PosizioneLeft
                    Case 2
                        Larghezza = PosizioneLeft / 2
                    Case 3
                        Larghezza = PosizioneLeft / 4
                    Case 4
                        Larghezza = PosizioneLeft / 8
                End Select

                ' A button wraps only when it would end more than 20 pixels past the panel width.
                ' With width 400 and L values 2, 2, 3: 200 at 0, then 200 at 200 (380 is not over
                ' 400), then 100 would reach 480, so it starts row 2 at 0.
                If Posizione + Larghezza - 20 > PosizioneLeft Then
                    numerorighe += 1
                    Posizione = 0
                    TopInizio += Altezza
                End If
                c.Left = Posizione
                c.Width = Larghezza
                c.Top = TopInizio
                c.Height = Altezza
                ' Tag is replaced by a new array that keeps the JSON object and stores the row,
                ' which the height pass and later layouts read.
                c.Tag = {c.Tag(0), numerorighe}
                Posizione += Larghezza
                If Not ListaPermuraRighe.ContainsKey(numerorighe) Then
                    ListaPermuraRighe.Add(numerorighe, New List(Of SimpleButton))
                End If
                ListaPermuraRighe(numerorighe).Add(c)
            Next

            ' With one row every button takes the panel's full height.
            If numerorighe = 1 Then
                For Each c As SimpleButton In ListaPulsanti
                    c.Height = Panel1.Height
                Next
            Else
                ' Division gives a Double that is rounded into the Integer: height 100 with 3 rows
                ' gives 33 and tops 0, 33 and 66.
                Altezza = Panel1.Height / numerorighe

                For Each c As SimpleButton In ListaPulsanti
                    c.Height = Altezza
                    If c.Tag(1) = 1 Then
                        c.Top = 0
                    Else
                        c.Top = c.Height * (c.Tag(1) - 1)
                    End If
                Next
            End If


            ' Vertical gaps: row 1 loses 5 at the bottom, the last row moves down 5 and loses 5,
            ' and middle rows lose 5 on each side. With the 100/3 example the rows span 0 to 28,
            ' 38 to 61 and 71 to 99.
            If numerorighe > 1 Then
                Dim Lista As New List(Of Integer)(ListaPermuraRighe.Keys)
                For Each ValoreRiga As Integer In Lista
                    If ValoreRiga = 1 Then
                        For i = 0 To ListaPermuraRighe(ValoreRiga).Count - 1
                            ListaPermuraRighe(ValoreRiga)(i).Height = ListaPermuraRighe(ValoreRiga)(i).Height - 5
                            ' A button alone in its row keeps its width and left edge; otherwise
                            ' the first loses 5 on the right, the last 5 on the left, and the
                            ' middle ones 5 on each side.
                            If i = 0 And i = ListaPermuraRighe(ValoreRiga).Count - 1 Then
                            ElseIf i = 0 Then
                                ListaPermuraRighe(ValoreRiga)(i).Width = ListaPermuraRighe(ValoreRiga)(i).Width - 5
                            ElseIf i = ListaPermuraRighe(ValoreRiga).Count - 1 Then
                                ListaPermuraRighe(ValoreRiga)(i).Width = ListaPermuraRighe(ValoreRiga)(i).Width - 5
                                ListaPermuraRighe(ValoreRiga)(i).Left = ListaPermuraRighe(ValoreRiga)(i).Left + 5
                            Else
                                ListaPermuraRighe(ValoreRiga)(i).Width = ListaPermuraRighe(ValoreRiga)(i).Width - 10
                                ListaPermuraRighe(ValoreRiga)(i).Left = ListaPermuraRighe(ValoreRiga)(i).Left + 5
                            End If

                        Next
                    ElseIf ValoreRiga = numerorighe Then
                        ' Last row: pushed down 5 so it sits 10 below the row above it, and still
                        ' ends at the row's bottom edge.
                        For i = 0 To ListaPermuraRighe(ValoreRiga).Count - 1
                            ListaPermuraRighe(ValoreRiga)(i).Top = ListaPermuraRighe(ValoreRiga)(i).Top + 5
                            ListaPermuraRighe(ValoreRiga)(i).Height = ListaPermuraRighe(ValoreRiga)(i).Height - 5
                            If i = 0 And i = ListaPermuraRighe(ValoreRiga).Count - 1 Then
                            ElseIf i = 0 Then
                                ListaPermuraRighe(ValoreRiga)(i).Width = ListaPermuraRighe(ValoreRiga)(i).Width - 5
                            ElseIf i = ListaPermuraRighe(ValoreRiga).Count - 1 Then
                                ListaPermuraRighe(ValoreRiga)(i).Width = ListaPermuraRighe(ValoreRiga)(i).Width - 5
                                ListaPermuraRighe(ValoreRiga)(i).Left = ListaPermuraRighe(ValoreRiga)(i).Left + 5
                            Else
                                ListaPermuraRighe(ValoreRiga)(i).Width = ListaPermuraRighe(ValoreRiga)(i).Width - 10
                                ListaPermuraRighe(ValoreRiga)(i).Left = ListaPermuraRighe(ValoreRiga)(i).Left + 5
                            End If
                        Next
                    Else
                        ' Middle rows shrink on both the top and the bottom to keep a 10-pixel gap
                        ' to each neighbour.
                        For i = 0 To ListaPermuraRighe(ValoreRiga).Count - 1
                            ListaPermuraRighe(ValoreRiga)(i).Top = ListaPermuraRighe(ValoreRiga)(i).Top + 5
                            ListaPermuraRighe(ValoreRiga)(i).Height = ListaPermuraRighe(ValoreRiga)(i).Height - 10
                            If i = 0 And i = ListaPermuraRighe(ValoreRiga).Count - 1 Then
                            ElseIf i = 0 Then
                                ListaPermuraRighe(ValoreRiga)(i).Width = ListaPermuraRighe(ValoreRiga)(i).Width - 5
                            ElseIf i = ListaPermuraRighe(ValoreRiga).Count - 1 Then
                                ListaPermuraRighe(ValoreRiga)(i).Width = ListaPermuraRighe(ValoreRiga)(i).Width - 5
                                ListaPermuraRighe(ValoreRiga)(i).Left = ListaPermuraRighe(ValoreRiga)(i).Left + 5
                            Else
                                ListaPermuraRighe(ValoreRiga)(i).Width = ListaPermuraRighe(ValoreRiga)(i).Width - 10
                                ListaPermuraRighe(ValoreRiga)(i).Left = ListaPermuraRighe(ValoreRiga)(i).Left + 5
                            End If
                        Next
                    End If
                Next
            Else
                ' A single row needs only the horizontal gaps, because it already fills the full
                ' height.
                Dim Lista As New List(Of Integer)(ListaPermuraRighe.Keys)
                For Each ValoreRiga As Integer In Lista
                    For i = 0 To ListaPermuraRighe(ValoreRiga).Count - 1
                        If i = 0 And i = ListaPermuraRighe(ValoreRiga).Count - 1 Then
                        ElseIf i = 0 Then
                            ListaPermuraRighe(ValoreRiga)(i).Width = ListaPermuraRighe(ValoreRiga)(i).Width - 5
                        ElseIf i = ListaPermuraRighe(ValoreRiga).Count - 1 Then
                            ListaPermuraRighe(ValoreRiga)(i).Width = ListaPermuraRighe(ValoreRiga)(i).Width - 5
                            ListaPermuraRighe(ValoreRiga)(i).Left = ListaPermuraRighe(ValoreRiga)(i).Left + 5
                        Else
                            ListaPermuraRighe(ValoreRiga)(i).Width = ListaPermuraRighe(ValoreRiga)(i).Width - 10
                            ListaPermuraRighe(ValoreRiga)(i).Left = ListaPermuraRighe(ValoreRiga)(i).Left + 5
                        End If

                    Next

                Next
            End If
        Catch ex As Exception

        Finally
            ' Runs even when an exception ends the layout early, and the exception itself is
            ' discarded.
            Panel1.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' NomeTabella is not used here.
    ''' </summary>
    Public Sub AggiornaDati(NomeTabella As String) Implements IWidget.AggiornaDati
        Try

            ' Once buttons exist, a refresh only re-lays them out; changes to BUTTONS show only
            ' after the list is emptied, as ImpostaParametri does.
            If ListaPulsanti.Count > 0 Then
                AllineaPulsanti()
            Else
                Dim dt1 As JToken = Nothing
                If _Parametri.TryGetValue("BUTTONS", dt1) Then
                    For Each J As JObject In _Parametri("BUTTONS")
                        ' Each entry has its own Try: if any field fails, the button is never
                        ' added to Panel1 or ListaPulsanti, and the remaining entries still load.
                        Try
                            Dim P As New SimpleButton
                            ' Row 1 is a placeholder until AllineaPulsanti assigns the real row.
                            P.Tag = {J, 1}
                            P.Font = New Font("Calibri", 12)
                            P.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
                            P.LookAndFeel.UseDefaultLookAndFeel() = False
                            P.Text = NT.TRD(J("LABEL").ToString)
                            P.Appearance.ForeColor = NT.COLORE(CType(J("CDT"), Integer))
                            P.Appearance.BackColor = NT.COLORE(CType(J("CDS"), Integer))
                            ' IMAGE 0 means no icon; otherwise its number, as text, selects the
                            ' menu icon entry and element 4 of it.
                            If CType(J("IMAGE"), Integer) <> 0 Then
                                P.Image = DB.TipiIconeMenu(CStr(CType(J("IMAGE"), Integer)))(4)
                            End If
                            AddHandler P.Click, AddressOf PremutoBottone
                            Panel1.Controls.Add(P)
                            ListaPulsanti.Add(P)
                        Catch ex As Exception

                        End Try
                    Next
                    ' Layout runs once after all buttons are added, so the row wrapping sees the
                    ' full list.
                    Me.AllineaPulsanti()
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public Property TagC As Object Implements IWidget.TagC
        Get
            Return Tag
        End Get
        Set(value As Object)
            Tag = value
        End Set
    End Property

    Public Property DockC As Windows.Forms.DockStyle Implements IWidget.DockC
        Get
            Return Me.Dock
        End Get
        Set(value As Windows.Forms.DockStyle)
            Dock = value
        End Set
    End Property

    Public Property Padre As CDashBoard Implements IWidget.Padre

    Public ReadOnly Property TipoWidget As CDashBoard.TipoWidget Implements IWidget.TipoWidget
        Get
            Return CDashBoard.TipoWidget.Pulsanti
        End Get
    End Property

    Public Property NomeWidget As String = NT.TR("NOTHINGA") Implements IWidget.NomeWidget

    Public Property Parametri As JObject = New JObject Implements IWidget.Parametri

    ''' <summary>
    ''' Opens FPulsantiWidget filled with one table row per button; only when the dialog reports
    ''' ParametriPulsantiCorretti does it replace BUTTONS and rebuild. Padre must be set before this
    ''' runs, because the save goes through it.
    ''' </summary>
    Public Sub ImpostaParametri() Implements IWidget.ImpostaParametri
        Dim ft As New FPulsantiWidget
        ft.PerPulsanti = True
        Dim c As Integer = 0
        Dim ldt1 As JToken = Nothing
        If _Parametri.TryGetValue("BUTTONS", ldt1) Then
            Dim dtv As DataTable = ft.CTabella1.TabellaDati
            For Each t As JObject In _Parametri("BUTTONS")
                Dim nr As DataRow = dtv.NewRow
                nr("ind") = c
                nr("NN") = False
                nr("CC") = 0
                nr("gguid") = Guid.NewGuid.ToString
                nr("label") = t("LABEL").ToString
                nr("ticona") = DB.TipiIconeMenu(CType(t("IMAGE"), String))(0)
                ' Colours that cannot convert to Integer are loaded as 0 for both fields.
                Try
                    nr("forecolor") = CType(t("CDT"), Integer)
                    nr("backcolor") = CType(t("CDS"), Integer)
                Catch ex As Exception
                    nr("forecolor") = 0
                    nr("backcolor") = 0
                End Try
                ' L is shown as translated text, and the reverse mapping below matches that same
                ' text to turn it back into a number.
                Select Case CType(t("L"), Integer)
                    Case 1
                        nr("larghezza") = NT.TR("FULL")
                    Case 2
                        nr("larghezza") = NT.TR("HALF")
                    Case 3
                        nr("larghezza") = NT.TR("AQUARTER")
                    Case 4
                        nr("larghezza") = NT.TR("ONEEIGHTH")
                End Select
                ' ACTIONS is edited as JSON text and parsed back into a JArray on save.
                nr("tvalore") = JsonConvert.SerializeObject(t("ACTIONS"))
                nr("imposta") = NT.TR("IMPOST")
                c += 1
                dtv.Rows.Add(nr)
            Next
        End If
        ft.ShowDialog()
        ' On cancel or invalid input, BUTTONS and the existing buttons are left untouched.
        If ft.ParametriPulsantiCorretti Then
            _Parametri.Remove("BUTTONS")
            Dim ar As New JArray

            Dim dt As DataTable = ft.CTabella1.TabellaDati
            For Each r As DataRow In dt.Rows
                Dim j As New JObject
                j.Add("LABEL", CType(r("label"), String))
                j.Add("IMAGE", DB.TipiIconeTONumero(CType(r("ticona"), String)))
                j.Add("CDT", CType(r("forecolor"), Integer))
                j.Add("CDS", CType(r("backcolor"), Integer))
                ' A width text that matches none of the four translations adds no L key to that
                ' button.
                Select Case r("larghezza")
                    Case NT.TR("FULL")
                        j.Add("L", 1)
                    Case NT.TR("HALF")
                        j.Add("L", 2)
                    Case NT.TR("AQUARTER")
                        j.Add("L", 3)
                    Case NT.TR("ONEEIGHTH")
                        j.Add("L", 4)
                End Select
                j.Add("ACTIONS", JsonConvert.DeserializeObject(Of JArray)(CType(r("tvalore"), String)))
                ar.Add(j)
            Next
            _Parametri.Add("BUTTONS", ar)
            ' Detaching the handler, removing the button and disposing both it and the font it
            ' created keeps the old buttons from lingering in Panel1.
            For Each p2 As SimpleButton In ListaPulsanti
                RemoveHandler p2.Click, AddressOf PremutoBottone
                Panel1.Controls.Remove(p2)
                Dim f2 As Font = p2.Font
                p2.Dispose()
                f2.Dispose()
            Next
            ' The list has to be empty before AggiornaDati, otherwise that call would only re-lay
            ' out the disposed buttons.
            ListaPulsanti.Clear()
            Padre.SalvaDashBoard(NT.Sistema.NomeUtente, True)
            FM.SincronizzaSilenzioso()
            Me.AggiornaDati("")
        End If


    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Tag, also exposed as TagC, must hold a Panel whose first control is this dashboard
        ' widget; any other value makes the cast throw.
        Dim MenuPuls As Panel = Me.Tag
        Dim Widget As IWidget = MenuPuls.Controls(0)
        FM.ResettaPopMenu()
        Padre.CreaMenuWidget(Widget, MenuPuls)
    End Sub

    ''' <summary>
    ''' Every resize recomputes all positions and sizes from Panel1's current dimensions, because
    ''' the layout is never cached.
    ''' </summary>
    Private Sub CDPulsanti_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        AllineaPulsanti()
    End Sub
End Class
