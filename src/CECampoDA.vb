''' <summary>
''' Shows one schema field as a bordered panel with a caption label, a value label and three picture
''' buttons, and lets the user change the field's position. Assigning Campo applies the field's
''' colour and font style codes. It also picks between the caption-and-placeholder layout and the
''' single-label layout used for separators and buttons. Ridimensiona, run on every resize,
''' positions the labels and buttons for the same two layouts. The up and down buttons find this
''' control in the shared Schema.ElencoCampiLocali array, swap its Indice with the neighbour's and
''' write both rows to so_fields, undoing the swap when a write fails.
''' </summary>
Friend Class CECampoDA
    ''' <summary>
    ''' Border colour read by the Paint handler; it starts from NT.ColoreBordoControllo and is
    ''' replaced when the field style has a CBO entry.
    ''' </summary>
    Public ColoreBordo As Color = NT.ColoreBordoControllo
    Private Sub BordoControllo_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' ColoreBordo is read at paint time, so a colour set later through Campo shows from the
        ' next repaint on.
        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, ColoreBordo, ButtonBorderStyle.Solid)
    End Sub
    Private _Campo As CDati.CCampoControllo
    Public Property Campo() As CDati.CCampoControllo
        Get
            Return _Campo
        End Get
        Set(ByVal Value As CDati.CCampoControllo)
            ' Style codes are applied in a fixed order, and the Obbligatorio check comes last so a
            ' required field's caption stays red even when CTE also sets a colour. CDS and TF are
            ' read without a ContainsKey check, so the style must contain both.
            _Campo = Value


            If _Campo.Stile.ContainsKey("CDT") Then LabelControl2.ForeColor = NT.COLORE(_Campo.Stile("CDT"))
            Me.BackColor = NT.COLORE(_Campo.Stile("CDS"))
            If _Campo.Stile.ContainsKey("CBO") Then ColoreBordo = NT.COLORE(_Campo.Stile("CBO"))
            If _Campo.Stile.ContainsKey("CTE") Then LabelControl1.ForeColor = NT.COLORE(_Campo.Stile("CTE"))

            ' TF picks the value label's font from FontCampoMobile: 0 regular, 1 bold, 2 italic;
            ' any other value leaves the font as it was.
            Select Case _Campo.Stile("TF")
                Case 0
                    LabelControl2.Font = New Font(FontCampoMobile.Name, FontCampoMobile.Size)
                Case 1
                    LabelControl2.Font = New Font(FontCampoMobile.Name, FontCampoMobile.Size, FontStyle.Bold)
                Case 2
                    LabelControl2.Font = New Font(FontCampoMobile.Name, FontCampoMobile.Size, FontStyle.Italic)
            End Select
            ' Separators and buttons hide the caption and show EtichettaCampo in one left-aligned
            ' label. Every other type shows the field name in square brackets, so NomeCampo
            ' "Totale" gives "[Totale]".
            If _Campo.TipoCampo = CDati.TipoCampo.Separatore Or _Campo.TipoCampo = CDati.TipoCampo.Pulsante Then

                LabelControl1.Visible = False
                LabelControl2.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
                LabelControl2.Appearance.Font = FontCampoMobile
                LabelControl2.Text = Campo.EtichettaCampo
            Else
                LabelControl2.Text = "[" & Campo.NomeCampo & "]"
            End If
            If _Campo.Obbligatorio Then LabelControl1.ForeColor = Color.Red


        End Set
    End Property

    ''' <summary>
    ''' Lays out the children for the current size. For normal fields the caption strip sits at top
    ''' 2 with height 14, and the value label is 26 high and ends 1 pixel above the bottom. Both are
    ''' 80 pixels narrower than the control, leaving room for the buttons. Example: a 300 x 50
    ''' control gives labels 220 wide and a value label Top of 50 - 26 - 1 = 23.
    ''' </summary>
    Public Sub Ridimensiona()

        ' Resize can fire before Campo is assigned, so nothing is moved until a field is present.
        If Not IsNothing(Campo) Then


            If Not Campo.TipoCampo = CDati.TipoCampo.Separatore And Not Campo.TipoCampo = CDati.TipoCampo.Pulsante Then

                LabelControl2.Left = 5
                LabelControl2.Width = Me.Width - 80
                LabelControl2.Height = 26
                LabelControl2.Top = Me.Height - LabelControl2.Height - 1

                LabelControl1.Height = 14
                LabelControl1.Left = 5
                LabelControl1.Width = LabelControl2.Width
                LabelControl1.Top = 2
                LabelControl1.Appearance.Options.UseTextOptions = True
                LabelControl1.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top

                ' The picture boxes are packed right to left with 5-pixel gaps: PictureBox2
                ' against the right edge, then PictureBox1, then PictureBox3, all vertically
                ' centred. An odd difference gives a fraction that is rounded on assignment to the
                ' Integer Top, e.g. (51 - 16) / 2 = 17.5 becomes 18.
                PictureBox2.Left = Me.Width - PictureBox2.Width - 5
                PictureBox2.Top = (Me.Height - PictureBox2.Height) / 2

                PictureBox1.Left = PictureBox2.Left - PictureBox1.Width - 5
                PictureBox1.Top = PictureBox2.Top

                PictureBox3.Left = PictureBox1.Left - PictureBox3.Width - 5
                PictureBox3.Top = PictureBox2.Top

            Else

                ' Separators and buttons let the single label fill the full height from the top;
                ' the button row is placed exactly as in the other branch.
                LabelControl2.Left = 5
                LabelControl2.Width = Me.Width - 80
                LabelControl2.Height = Me.Height
                LabelControl2.Top = 0

                PictureBox2.Left = Me.Width - PictureBox2.Width - 5
                PictureBox2.Top = (Me.Height - PictureBox2.Height) / 2

                PictureBox1.Left = PictureBox2.Left - PictureBox1.Width - 5
                PictureBox1.Top = PictureBox2.Top

                PictureBox3.Left = PictureBox1.Left - PictureBox3.Width - 5
                PictureBox3.Top = PictureBox2.Top

            End If
        End If

    End Sub


    ''' <summary>
    ''' Keeps the layout in step with every size change, including changes made through WidthC and
    ''' HeightC.
    ''' </summary>
    Private Sub CDummy_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Ridimensiona()
    End Sub
    Private _Etichetta As String = ""
    Public Property Etichetta() As String
        Get
            Return _Etichetta
        End Get
        Set(ByVal Value As String)
            ' Campo must be set first, since its type decides which label gets the text: the main
            ' label for separators and buttons, the caption label otherwise.
            _Etichetta = Value
            If Campo.TipoCampo = CDati.TipoCampo.Separatore Or Campo.TipoCampo = CDati.TipoCampo.Pulsante Then
                LabelControl2.Text = _Etichetta
            Else
                LabelControl1.Text = _Etichetta
            End If

        End Set
    End Property
    Public Sub New()
        InitializeComponent()
        LabelControl1.ForeColor = NT.ColoreEtichettaCampo
    End Sub
    Private _LEtichetta As Single = 0
    Public Property LEtichetta() As Single
        Get
            Return _LEtichetta
        End Get
        Set(ByVal Value As Single)
            _LEtichetta = Value
        End Set
    End Property
    ''' <summary>
    ''' LeftC, TopC, WidthC and HeightC pass straight through to the control's own bounds; setting
    ''' WidthC or HeightC raises Resize and so runs Ridimensiona.
    ''' </summary>
    Public Property LeftC() As Integer
        Get
            LeftC = Me.Left
        End Get
        Set(ByVal Value As Integer)
            Me.Left = Value
        End Set
    End Property
    Public Property TopC() As Integer
        Get
            TopC = Me.Top
        End Get
        Set(ByVal Value As Integer)
            Me.Top = Value
        End Set
    End Property
    Public Property WidthC() As Integer
        Get
            WidthC = Me.Width
        End Get
        Set(ByVal Value As Integer)
            Me.Width = Value
        End Set
    End Property
    Public Property HeightC() As Integer
        Get
            HeightC = Me.Height
        End Get
        Set(ByVal Value As Integer)
            Me.Height = Value
        End Set
    End Property
    Private _Schema As CDatiAggiuntivi
    ''' <summary>
    ''' Owner of the shared field list; the move buttons and the menu button work through it, so it
    ''' must be set before they are clicked.
    ''' </summary>
    Public Property Schema() As CDatiAggiuntivi
        Get
            Schema = _Schema
        End Get
        Set(ByVal Value As CDatiAggiuntivi)
            _Schema = Value
        End Set
    End Property
    '23.10.2023 nuova gestione spostamenti
    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        ' Finds this control's position by reference equality, scanning from 1 to the upper bound,
        ' so slot 0 is never considered.
        Dim Indice As Integer = 0
        For Riga As Integer = 1 To UBound(_Schema.ElencoCampiLocali)
            If _Schema.ElencoCampiLocali(Riga).Equals(Me) Then
                Indice = Riga
                Exit For
            End If
        Next

        ' The first position has nothing above it, so the click does nothing there. Otherwise the
        ' Indice values are swapped in memory first. For example, position 3 with Indice 30 and
        ' position 2 with Indice 20 become 20 and 30. The array order itself is not changed here.
        If Not Indice = 1 Then
            Dim sql As String
            Dim VecchioIndice As Integer = _Schema.ElencoCampiLocali(Indice).Campo.Indice
            _Schema.ElencoCampiLocali(Indice).Campo.Indice = _Schema.ElencoCampiLocali(Indice - 1).Campo.Indice
            _Schema.ElencoCampiLocali(Indice - 1).Campo.Indice = VecchioIndice
            ' Writes this field's new Indice together with fresh tid and ut values; user, table
            ' and field names have single quotes doubled so they stay valid inside the SQL
            ' literals.
            sql = "UPDATE so_fields SET " & _
                                            "tid=" & NT.NTID() & "," & _
                                            "ut='" & Replace(NT.Sistema.NomeUtente, "'", "''") & "'," & _
                                            "ind=" & _Schema.ElencoCampiLocali(Indice).Campo.Indice & " " & _
                                        "WHERE tablename='" & Replace(_Schema.ElencoCampiLocali(Indice).Campo.NomeTabella, "'", "''") & "' " & _
                                        "AND fieldname='" & Replace(_Schema.ElencoCampiLocali(Indice).Campo.NomeCampo, "'", "''") & "'"

            If Not NT.Sistema.EseguiSQL(sql, Errore, "248", False) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                ' Restores both indices in memory.
                _Schema.ElencoCampiLocali(Indice - 1).Campo.Indice = _Schema.ElencoCampiLocali(Indice).Campo.Indice
                ' The previous line must run first: it copies this entry's swapped value (20 in
                ' the example) back to the neighbour before this entry gets its old 30.
                _Schema.ElencoCampiLocali(Indice).Campo.Indice = VecchioIndice
                Exit Sub
            Else
                ' The row is passed to DB.SalvainSyncBOX only after its update succeeded, keyed as
                ' "*" & table & "|" & field.
                DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & _Schema.ElencoCampiLocali(Indice).Campo.NomeTabella & "|" & _Schema.ElencoCampiLocali(Indice).Campo.NomeCampo, 0)
            End If
            ' Second write, for the neighbour that now holds this field's old Indice.
            sql = "UPDATE so_fields SET " & _
                                            "tid=" & NT.NTID() & "," & _
                                            "ut='" & Replace(NT.Sistema.NomeUtente, "'", "''") & "'," & _
                                            "ind=" & _Schema.ElencoCampiLocali(Indice - 1).Campo.Indice & " " & _
                                        "WHERE tablename='" & Replace(_Schema.ElencoCampiLocali(Indice - 1).Campo.NomeTabella, "'", "''") & "' " & _
                                        "AND fieldname='" & Replace(_Schema.ElencoCampiLocali(Indice - 1).Campo.NomeCampo, "'", "''") & "'"

            If Not NT.Sistema.EseguiSQL(sql, Errore, "249", False) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                ' Restores both indices in memory and writes the first row back.
                _Schema.ElencoCampiLocali(Indice - 1).Campo.Indice = _Schema.ElencoCampiLocali(Indice).Campo.Indice
                _Schema.ElencoCampiLocali(Indice).Campo.Indice = VecchioIndice
                ' The first row is already stored with the swapped value, so it is rewritten with
                ' its restored Indice to keep the table matching memory; if that write also fails,
                ' only the error is shown.
                sql = "UPDATE so_fields SET " & _
                                                "tid=" & NT.NTID() & "," & _
                                                "ut='" & Replace(NT.Sistema.NomeUtente, "'", "''") & "'," & _
                                                "ind=" & _Schema.ElencoCampiLocali(Indice).Campo.Indice & " " & _
                                            "WHERE tablename='" & Replace(_Schema.ElencoCampiLocali(Indice).Campo.NomeTabella, "'", "''") & "' " & _
                                            "AND fieldname='" & Replace(_Schema.ElencoCampiLocali(Indice).Campo.NomeCampo, "'", "''") & "'"
                If Not NT.Sistema.EseguiSQL(sql, Errore, "248", False) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                Else
                    DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & _Schema.ElencoCampiLocali(Indice).Campo.NomeTabella & "|" & _Schema.ElencoCampiLocali(Indice).Campo.NomeCampo, 0)
                End If
                Exit Sub
            Else
                DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & _Schema.ElencoCampiLocali(Indice - 1).Campo.NomeTabella & "|" & _Schema.ElencoCampiLocali(Indice - 1).Campo.NomeCampo, 0)
            End If
            ' Reached only when both rows were written.
            _Schema.RiallineaIndiciCampi()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the up button. It swaps with the next entry instead and does nothing for the last
    ''' position. It uses error codes 250 and 251, with 250 reused for the rollback write.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim Indice As Integer = 0
        For Riga As Integer = 1 To UBound(_Schema.ElencoCampiLocali)
            If _Schema.ElencoCampiLocali(Riga).Equals(Me) Then
                Indice = Riga
                Exit For
            End If
        Next

        ' The last position has nothing below it; with an upper bound of 5, a field at position 5
        ' stays put.
        If Indice <> UBound(_Schema.ElencoCampiLocali) Then
            Dim sql As String
            Dim VecchioIndice As Integer = _Schema.ElencoCampiLocali(Indice).Campo.Indice
            _Schema.ElencoCampiLocali(Indice).Campo.Indice = _Schema.ElencoCampiLocali(Indice + 1).Campo.Indice
            _Schema.ElencoCampiLocali(Indice + 1).Campo.Indice = VecchioIndice
            sql = "UPDATE so_fields SET " & _
                                            "tid=" & NT.NTID() & "," & _
                                            "ut='" & Replace(NT.Sistema.NomeUtente, "'", "''") & "'," & _
                                            "ind=" & _Schema.ElencoCampiLocali(Indice).Campo.Indice & " " & _
                                        "WHERE tablename='" & Replace(_Schema.ElencoCampiLocali(Indice).Campo.NomeTabella, "'", "''") & "' " & _
                                        "AND fieldname='" & Replace(_Schema.ElencoCampiLocali(Indice).Campo.NomeCampo, "'", "''") & "'"

            If Not NT.Sistema.EseguiSQL(sql, Errore, "250", False) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                ' Restores both indices in memory.
                _Schema.ElencoCampiLocali(Indice + 1).Campo.Indice = _Schema.ElencoCampiLocali(Indice).Campo.Indice
                _Schema.ElencoCampiLocali(Indice).Campo.Indice = VecchioIndice
                Exit Sub
            Else
                DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & _Schema.ElencoCampiLocali(Indice).Campo.NomeTabella & "|" & _Schema.ElencoCampiLocali(Indice).Campo.NomeCampo, 0)
            End If
            sql = "UPDATE so_fields SET " & _
                                            "tid=" & NT.NTID() & "," & _
                                            "ut='" & Replace(NT.Sistema.NomeUtente, "'", "''") & "'," & _
                                            "ind=" & _Schema.ElencoCampiLocali(Indice + 1).Campo.Indice & " " & _
                                        "WHERE tablename='" & Replace(_Schema.ElencoCampiLocali(Indice + 1).Campo.NomeTabella, "'", "''") & "' " & _
                                        "AND fieldname='" & Replace(_Schema.ElencoCampiLocali(Indice + 1).Campo.NomeCampo, "'", "''") & "'"

            If Not NT.Sistema.EseguiSQL(sql, Errore, "251", False) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                ' Restores both indices in memory and writes the first row back.
                _Schema.ElencoCampiLocali(Indice + 1).Campo.Indice = _Schema.ElencoCampiLocali(Indice).Campo.Indice
                ' Same order rule as in the up handler: the neighbour is restored from this entry
                ' before this entry gets VecchioIndice back.
                _Schema.ElencoCampiLocali(Indice).Campo.Indice = VecchioIndice
                sql = "UPDATE so_fields SET " & _
                                                "tid=" & NT.NTID() & "," & _
                                                "ut='" & Replace(NT.Sistema.NomeUtente, "'", "''") & "'," & _
                                                "ind=" & _Schema.ElencoCampiLocali(Indice).Campo.Indice & " " & _
                                            "WHERE tablename='" & Replace(_Schema.ElencoCampiLocali(Indice).Campo.NomeTabella, "'", "''") & "' " & _
                                            "AND fieldname='" & Replace(_Schema.ElencoCampiLocali(Indice).Campo.NomeCampo, "'", "''") & "'"
                If Not NT.Sistema.EseguiSQL(sql, Errore, "250", False) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                Else
                    DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & _Schema.ElencoCampiLocali(Indice).Campo.NomeTabella & "|" & _Schema.ElencoCampiLocali(Indice).Campo.NomeCampo, 0)
                End If
                Exit Sub
            Else
                DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & _Schema.ElencoCampiLocali(Indice + 1).Campo.NomeTabella & "|" & _Schema.ElencoCampiLocali(Indice + 1).Campo.NomeCampo, 0)
            End If
            ' Called only after both rows were stored.
            _Schema.RiallineaIndiciCampi()
        End If

    End Sub

    '23.10.2023 nuova gestione spostamenti
    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        ' Hands this control to Schema.CreaMenuCampo; nothing else happens in this handler.
        _Schema.CreaMenuCampo(Me)
    End Sub


End Class
