' Groups field controls into one section and lays them out in rows according to each field's width
' category. AggiungiControlloCampo appends each field to ElencoCampiSchema. When the field has no
' control yet, it builds one through DB, sets its flags and adds it to PannelloContenitore.
' AllineaCampi later sorts those entries by Indice, assigns LeftC, TopC, WidthC and HeightC (using
' TopControllo to find the bottom of a row) and sizes the panel to the lowest edge. A resize
' reruns the layout and raises RidimensionatoSchema, and a click on PictureBox3 hides the section
' and shows it inside a CDatiAggiuntivi view on the tab page.
Imports DevExpress.XtraEditors

Partial Class CSezioneMobile

    Public IndicePannello As Integer = 0

    Public _Pannello As String = ""

    Public Property Pannello As String
        Get
            Return _Pannello
        End Get
        Set(value As String)
            ' A non-Nothing value collapses the first TableLayoutPanel1 row and hides PictureBox3,
            ' which removes the click that opens the CDatiAggiuntivi view; Nothing changes neither
            ' the layout nor the stored value.
            If Not IsNothing(value) Then
                TableLayoutPanel1.RowStyles(0).Height = 0
                PictureBox3.Visible = False
                _Pannello = value
            End If
        End Set
    End Property

    Private _Dettaglio As IDettaglio = Nothing
    Public Property Dettaglio As IDettaglio
        Get
            Return _Dettaglio
        End Get
        Set(value As IDettaglio)
            _Dettaglio = value
        End Set
    End Property

    Private _PaginaTAB As DevExpress.XtraTab.XtraTabPage = Nothing
    Public Property PaginaTAB As DevExpress.XtraTab.XtraTabPage
        Get
            Return _PaginaTAB
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTAB = value
        End Set
    End Property

    Private _ElencoCampi As Generic.Dictionary(Of String, CDati.CCampoControllo)
    Public Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo)
        Get
            Return _ElencoCampi
        End Get
        Set(value As Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property

    ''' <summary>
    ''' Element 0 is the placeholder created by the constructor, so real entries start at index 1
    ''' and every loop below runs from 1 to UBound.
    ''' </summary>
    Public ElencoCampiSchema() As CDati.CCampoControllo    'Elenco campi dello schema
    ''' <summary>
    ''' Recomputed by AllineaCampi as the lowest bottom edge of any placed control plus a 20 px
    ''' margin, then copied to the panel height.
    ''' </summary>
    Public AltezzaMassima As Single = 0            'Altezza massima del pannello

    Public Sub New()

        ' Chiamata richiesta dalla progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        ReDim ElencoCampiSchema(0)

        ' The panel stays collapsed until AllineaCampi gives it a height.
        Me.PannelloContenitore.Height = 0

        Me.Contenitore.LookAndFeel.SkinName = MMain.SkinControllo
        Me.TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondoFinestre

    End Sub

    ''' <summary>
    ''' Returns False when DB yields no control or when an exception occurs; only the exception path
    ''' fills errore, with code E175 plus table and field names. The field is appended on every
    ''' call, so adding the same field twice creates two entries, although only the first call
    ''' builds a control.
    ''' </summary>
    Public Function AggiungiControlloCampo(ByRef Campo As CDati.CCampoControllo, Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As Boolean

        'Inizializzazione variabili
        errore.Reset()

        Try

            'Aggiungo il campo all'Elenco Campi
            Dim i As Integer = UBound(ElencoCampiSchema) + 1
            ' The array grows by one slot per call, copying the existing entries each time.
            ReDim Preserve ElencoCampiSchema(i)
            ElencoCampiSchema(i) = Campo

            'Aggiungo il ControlloCampo (solo se non è stato già aggiunto)
            If IsNothing(Campo.Controllo) Then

                'DB
                Campo.Controllo = DB.CreaControlloCampo(Campo)

                ' On this path the field remains in ElencoCampiSchema with no control; the layout
                ' loops skip such entries.
                If IsNothing(Campo.Controllo) Then
                    Return False
                Else

                    Campo.Controllo.Campo = Campo

                    Campo.Controllo.Obbligatorio = Campo.Obbligatorio

                    ' Encrypted fields become read-only when the system has no encryption key;
                    ' otherwise their editability comes from NT.NPER, the same as for plain
                    ' fields.
                    If Campo.Criptato Then
                        If Sistema.ChiaveCifratura = "" Then
                            Campo.Controllo.Editabile = False
                        Else
                            Campo.Controllo.Editabile = NT.NPER(Campo.Editabile, Sistema)
                        End If
                    Else
                        Campo.Controllo.Editabile = NT.NPER(Campo.Editabile, Sistema)
                    End If

                    Campo.Controllo.Visualizzabile = NT.NPER(Campo.Visualizzabile, Sistema)

                    ' The control receives the dictionary and detail references held at this
                    ' moment, so assigning ElencoCampi or Dettaglio later does not reach controls
                    ' already built.
                    Campo.Controllo.ElencoCampi = Me.ElencoCampi

                    Campo.Controllo.Dettaglio = Me._Dettaglio

                    PannelloContenitore.Controls.Add(Campo.Controllo)

                End If


            End If

        Catch ex As Exception
            errore.CodiceErrore = "E175"
            errore.MessaggioErrore = "(" & Campo.NomeTabella & "-" & Campo.NomeCampo & ") " & ex.Message
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Returns the bottom of the row that starts at Altezza: Altezza plus the tallest HeightC among
    ''' controls whose TopC equals it exactly. Example: controls at top 10 with heights 30 and 60
    ''' give 70; with no match it returns Altezza unchanged.
    ''' </summary>
    Public Function TopControllo(Altezza As Single) As Single

        Dim MaxHeigth As Integer = 0

        For i As Integer = 1 To UBound(ElencoCampiSchema)
            If Not IsNothing(ElencoCampiSchema(i).Controllo) AndAlso ElencoCampiSchema(i).Controllo.TopC = Altezza AndAlso ElencoCampiSchema(i).Controllo.HeightC > MaxHeigth Then
                MaxHeigth = ElencoCampiSchema(i).Controllo.HeightC
            End If
        Next

        TopControllo = Altezza + MaxHeigth

    End Function

    Public Sub AllineaCampi()
        Try

            Me.AltezzaMassima = 0

            'Verifica presenza Pannello (se non presenta lo Schema, non eseguo il calcolo di Top e Left)
            If IsNothing(Me.ElencoCampiSchema) Then
                ' With only the placeholder entry, the panel gets a fixed 30 px height and no
                ' positions are computed.
                Me.PannelloContenitore.Height = 30
                Exit Sub
            ElseIf UBound(Me.ElencoCampiSchema) = 0 Then
                Me.PannelloContenitore.Height = 30
                Exit Sub
            End If

            ' Scrolling back to the origin first keeps the new coordinates relative to the top of
            ' the content rather than to the current scroll offset.
            Me.Contenitore.AutoScrollPosition =
                            New System.Drawing.Point(0, 0)

            Dim LarghezzaPannello As Single
            LarghezzaPannello = Contenitore.ClientSize.Width
            Dim MarginLeft As Single
            Dim MarginTop As Single
            Dim TopCol As Single
            Dim AltezzaControllo As Integer

            MarginLeft = 10 'Spazio Sinistro
            MarginTop = 10 'Spazio Superiore

            TopCol = MarginTop
            Dim TopMax As Single = MarginTop
            Dim ControlloSuTuttaRiga As Boolean = False

            Dim LarghezzaUtilizzata As Single
            LarghezzaUtilizzata = LarghezzaPannello

            If LarghezzaUtilizzata < 0 Then
                Exit Sub
            End If

            AltezzaControllo = MMain.AltezzaControlloStandard
            Dim LeftNuovaCoord As Single = 0
            Dim WidthControllo As Single

            'Suspend pannello
            Contenitore.SuspendLayout()

            WidthControllo = 0

            'Riordina indice
            Dim oggetto As CDati.CCampoControllo
            ' The nested swap over all pairs leaves ElencoCampiSchema sorted ascending by Indice
            ' in place, so the array order, and therefore the placement order, follows Indice.
            For i As Integer = 1 To UBound(ElencoCampiSchema)
                For k As Integer = 1 To UBound(Me.ElencoCampiSchema)
                    If ElencoCampiSchema(i).Indice < ElencoCampiSchema(k).Indice Then
                        oggetto = ElencoCampiSchema(i)
                        ElencoCampiSchema(i) = ElencoCampiSchema(k)
                        ElencoCampiSchema(k) = oggetto
                    End If
                Next
            Next

            For i As Integer = 1 To UBound(Me.ElencoCampiSchema)

                If Not IsNothing(Me.ElencoCampiSchema(i).Controllo) Then

                    ControlloSuTuttaRiga = False

                    'ALTEZZA
                    If Me.ElencoCampiSchema(i).TipoCampo = CDati.TipoCampo.Immagine Or Me.ElencoCampiSchema(i).TipoCampo = CDati.TipoCampo.Firma Then
                        ' Image and signature fields get twice the standard height, and full-width
                        ' separators and buttons get two thirds of it; with a standard of 30 this
                        ' gives 60 and 20.
                        AltezzaControllo = MMain.AltezzaControlloStandard * 2
                    ElseIf Me.ElencoCampiSchema(i).TipoCampo = CDati.TipoCampo.Separatore And Me.ElencoCampiSchema(i).Larghezza = CDati.CCampo.TipLarghezza.Totale Then
                        AltezzaControllo = MMain.AltezzaControlloStandard / 1.5
                    ElseIf Me.ElencoCampiSchema(i).TipoCampo = CDati.TipoCampo.Pulsante And Me.ElencoCampiSchema(i).Larghezza = CDati.CCampo.TipLarghezza.Totale Then
                        AltezzaControllo = MMain.AltezzaControlloStandard / 1.5
                    Else
                        AltezzaControllo = MMain.AltezzaControlloStandard
                    End If

                    'LARGHEZZA
                    If Me.ElencoCampiSchema(i).Larghezza = 0 Then
                        ' A width of 0 is written back to the field as full width.
                        Me.ElencoCampiSchema(i).Larghezza = CDati.CCampo.TipLarghezza.Totale
                    End If

                    If Me.ElencoCampiSchema(i).Larghezza = CDati.CCampo.TipLarghezza.Totale Then
                        WidthControllo = LarghezzaUtilizzata
                        ControlloSuTuttaRiga = True
                        ' For full-width fields, a custom Altezza other than 0 or the standard
                        ' replaces the height chosen above, including the image and separator
                        ' cases.
                        If Me.ElencoCampiSchema(i).Altezza <> 0 And Me.ElencoCampiSchema(i).Altezza <> MMain.AltezzaControlloStandard Then
                            AltezzaControllo = Me.ElencoCampiSchema(i).Altezza
                        End If
                    ElseIf Me.ElencoCampiSchema(i).Larghezza = CDati.CCampo.TipLarghezza.Mezzo Then
                        ' Example with an 800 px container: half gives 400, quarter 200, eighth
                        ' 100, each later reduced by 20 px of margins.
                        WidthControllo = LarghezzaUtilizzata / 2
                    ElseIf Me.ElencoCampiSchema(i).Larghezza = CDati.CCampo.TipLarghezza.Quarto Then
                        WidthControllo = LarghezzaUtilizzata / 4
                    ElseIf Me.ElencoCampiSchema(i).Larghezza = CDati.CCampo.TipLarghezza.Ottavo Then
                        WidthControllo = LarghezzaUtilizzata / 8
                    Else
                        ' Width values outside the known categories fall back to a whole row.
                        WidthControllo = LarghezzaUtilizzata
                        ControlloSuTuttaRiga = True
                    End If

                    Dim NewTop As Single


                    ' When the control does not fit in the space left on the row, it wraps to a
                    ' new row 10 px below the tallest control starting at the current TopCol.
                    If LeftNuovaCoord + WidthControllo > LarghezzaUtilizzata Then
                        LeftNuovaCoord = 0
                        NewTop = TopControllo(TopCol) + 10
                        TopCol = NewTop
                    End If

                    'Riposiziono il controllo
                    Me.ElencoCampiSchema(i).Controllo.LeftC = MarginLeft + LeftNuovaCoord     'Posizione spaziata di (10)pxl
                    ' Each slot keeps 10 px on both sides. Example: two half-width fields at 800
                    ' px get LeftC 10 and 410, each with WidthC 380.
                    Me.ElencoCampiSchema(i).Controllo.WidthC = WidthControllo - (MarginLeft * 2)     'Dimensione spaziata fra controlli (Sinistra e Destra)

                    Me.ElencoCampiSchema(i).Controllo.TopC = TopCol
                    Me.ElencoCampiSchema(i).Controllo.HeightC = AltezzaControllo

                    LeftNuovaCoord += WidthControllo


                    If TopCol + Me.ElencoCampiSchema(i).Controllo.HeightC > Me.AltezzaMassima Then
                        Me.AltezzaMassima = TopCol + Me.ElencoCampiSchema(i).Controllo.HeightC
                    End If

                    ' Once the row is exactly filled, TopCol moves 10 px below the row's tallest
                    ' control (for the first entry, below its own height) and the row-compaction
                    ' check runs.
                    If LeftNuovaCoord >= LarghezzaUtilizzata Then

                        LeftNuovaCoord = 0

                        If i > 1 Then
                            TopCol = TopControllo(Me.ElencoCampiSchema(i).Controllo.TopC) + 10
                        Else
                            TopCol = Me.ElencoCampiSchema(i).Controllo.TopC + Me.ElencoCampiSchema(i).Controllo.HeightC + 10
                        End If

                        'Compatta le righe se in una riga non ci sono più controlli a fianco
                        Dim TubaRiga As Boolean = True

                        ' TubaRiga stays True only when every control at this row's top is a
                        ' separator or a button, so rows containing an ordinary field are never
                        ' compacted.
                        For k As Integer = 1 To UBound(Me.ElencoCampiSchema)
                            If Not IsNothing(Me.ElencoCampiSchema(k).Controllo) AndAlso Me.ElencoCampiSchema(k).Controllo.TopC = Me.ElencoCampiSchema(i).Controllo.TopC And
                                Me.ElencoCampiSchema(k).TipoCampo <> CDati.TipoCampo.Separatore And
                                Me.ElencoCampiSchema(k).TipoCampo <> CDati.TipoCampo.Pulsante Then

                                TubaRiga = False
                                Exit For
                            End If
                        Next


                        If TubaRiga Then

                            'ReportaTop
                            Dim lista As New List(Of Integer)
                            Dim Tubato As Boolean = False

                            ' TopMax holds the top of the row just completed, so this collects
                            ' that row's controls. Unless the last control spans the whole row,
                            ' TopCol is pulled up once by a third of the first matching control's
                            ' height. Example: height 30 moves TopCol up by 10, because the -10
                            ' and +10 cancel.
                            For k As Integer = 1 To UBound(Me.ElencoCampiSchema)
                                If Not IsNothing(Me.ElencoCampiSchema(k).Controllo) AndAlso Me.ElencoCampiSchema(k).Controllo.TopC = TopMax Then
                                    If Not Tubato And Not ControlloSuTuttaRiga Then
                                        TopCol = TopCol - 10 - (Me.ElencoCampiSchema(k).Controllo.HeightC - (Me.ElencoCampiSchema(k).Controllo.HeightC / 1.5))
                                        TopCol += 10
                                        Tubato = True
                                    End If
                                    lista.Add(k)
                                End If
                            Next

                            ' Heights shrink to two thirds (30 becomes 20) only when the row holds
                            ' more than one control and the last one does not span the whole row.
                            If lista.Count > 1 And Not ControlloSuTuttaRiga Then
                                'Dimensiono la riga
                                For Each k As Integer In lista
                                    ElencoCampiSchema(k).Controllo.HeightC /= 1.5
                                Next
                            End If

                        End If


                        ' Remembers where the next row starts, for the next compaction check.
                        TopMax = TopCol


                    End If

                End If

            Next

            'Resume pannello
            Contenitore.ResumeLayout()

            ' AltezzaMassima is based on heights before any compaction, so the panel may be taller
            ' than the compacted rows.
            Me.AltezzaMassima += 20

            Me.PannelloContenitore.Height = Me.AltezzaMassima

        Catch ex As Exception
            ' Layout is resumed on failure as well, so the container is not left suspended before
            ' the message is shown.
            Contenitore.ResumeLayout()
            FM.VisualizzaErrore(ex.Message)
        End Try

    End Sub

    Public Event RidimensionatoSchema(Schema As CSezioneMobile)

    Dim DatiAggiuntivi As CDatiAggiuntivi = Nothing
    Private Sub CSchema_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        ' Errors from AllineaCampi or from RidimensionatoSchema handlers are skipped, and the
        ' event is still raised after a failed layout.
        On Error Resume Next
        Me.AllineaCampi()
        RaiseEvent RidimensionatoSchema(Me)

    End Sub

    Private Sub Contenitore_Layout(sender As Object, e As LayoutEventArgs) Handles Contenitore.Layout
        ' Runs on every layout pass, because the fields are sized to ClientSize width and
        ' horizontal scrolling is not used.
        Contenitore.HorizontalScroll.Visible = False
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click

        Me.Visible = False

        ' The view is created once, docked to fill the tab page and kept hidden while it is
        ' filled; later clicks reuse it. Both paths reassign Sezione and rerun its layout before
        ' showing it.
        If IsNothing(DatiAggiuntivi) Then

            DatiAggiuntivi = New CDatiAggiuntivi
            DatiAggiuntivi.PaginaTAB = Me._PaginaTAB
            DatiAggiuntivi.Attiva = True
            DatiAggiuntivi.Visible = False
            Me.PaginaTAB.Controls.Add(DatiAggiuntivi)
            DatiAggiuntivi.Dock = DockStyle.Fill
            DatiAggiuntivi.PannelloContenitore.SuspendLayout()
            DatiAggiuntivi.Sezione = Me
            DatiAggiuntivi.PannelloContenitore.ResumeLayout()
            DatiAggiuntivi.AllineaCampi()
            DatiAggiuntivi.PannelloContenitore.Invalidate()
            DatiAggiuntivi.Visible = True

        Else

            DatiAggiuntivi.Attiva = True
            DatiAggiuntivi.Sezione = Me
            DatiAggiuntivi.AllineaCampi()
            DatiAggiuntivi.PannelloContenitore.Invalidate()
            DatiAggiuntivi.Visible = True

        End If


    End Sub
End Class
