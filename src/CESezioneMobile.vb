' Lays out a section's fields in rows whose widths are fractions of the container width, and keeps
' that layout in step with resizing and reordering. ElencoCampiLocali is used from index 1, with
' slot 0 left empty, and an upper bound of 0 means the section is empty. AllineaCampi places each
' field left to right, wraps when a row overflows, and records every placement in Rettangoli. It
' then sizes PannelloContenitore to the lowest field, using TopControllo to find where a row ends.
' A resize realigns and raises RidimensionatoSchema, while RiallineaIndiciCampi reorders and
' renumbers fields by Indice before realigning.
Imports Zenrerex.CDati
Imports DevExpress.XtraReports.UI
Imports DevExpress.Utils
Imports TXTextControl
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports System.Linq

Partial Class CESezioneMobile
    ''' <summary>
    ''' When true, AllineaCampi stacks every field at full width and height 25 with no margins, and
    ''' hides labels except on separators and buttons.
    ''' </summary>
    Public GrigliaVerticale As Boolean = False

    ''' <summary>
    ''' RiallineaIndiciCampi adds this offset to each array position when renumbering, so the first
    ''' field becomes IndicePartenza + 1.
    ''' </summary>
    Public IndicePartenza As Integer = 0
    Public IndicePannello As Integer = 0

    'Variabili per gestione tabelle in modalità windows/web.
    ' Abbiamo dentro riferimenti a degli oggetti che non servono a nulla, ma che ci evitano di riscrivere codice nella gestio-
    ' ne delle viste.
    Public PaginaTAB As DevExpress.XtraTab.XtraTabPage = Nothing

    'Campi di raggruppamento della maschera.
    Public ElencoCampiTotali As New Dictionary(Of String, CCampoMobileDummy)

    'Campi dello schema: eventualmente potrebbe essere ridondante col contenitore TAB.
    Public ElencoCampiLocali() As CCampoMobileDummy

    'Variabili per la visualizzazione degli elementi in fase di trascinamento.
    Public ImmagineDRAG As New PictureBox
    Public CursoreDRAG As New Label
    Public LineaDRAG As New Label

    'Gestione visualizzazione tabella durante il drag&drop;
    Public Rettangoli As New List(Of Object())

    Private _Dettaglio As CEDettaglioMobile = Nothing

    Private _Pannello As String = ""

    Public Property Dettaglio As CEDettaglioMobile
        Get
            Return _Dettaglio
        End Get
        Set(ByVal value As CEDettaglioMobile)
            _Dettaglio = value
        End Set
    End Property


    ''' <summary>
    ''' ReDim to (0) leaves only the unused slot 0, which the guards elsewhere treat as an empty
    ''' section. The drag label and the hidden red line become children of the drag picture box.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Effettuare le eventuali aggiunte di inizializzazione dopo la chiamata a InitializeComponent().
        ReDim ElencoCampiLocali(0)
        'Proprietà della label del nome dei campi in trascinamento.
        CursoreDRAG.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        CursoreDRAG.Font = New Font("Calibri", 12, FontStyle.Bold)
        LineaDRAG.Visible = False
        LineaDRAG.BackColor = Color.Red

        ImmagineDRAG.Controls.Add(LineaDRAG)
        ImmagineDRAG.Controls.Add(CursoreDRAG)
    End Sub

    Public Property Pannello As String
        Get
            Return _Pannello
        End Get
        Set(value As String)
            _Pannello = value
        End Set
    End Property

    ''' <summary>
    ''' AllineaCampi recomputes this on each run as the lowest field bottom plus 20, and uses it as
    ''' the height of PannelloContenitore.
    ''' </summary>
    Public AltezzaMassima As Integer = 0
    ''' <summary>
    ''' Only the mouse wheel handler updates this, with the vertical scroll value.
    ''' </summary>
    Public PosizioneSCROOL As Single = 0

    ''' <summary>
    ''' Returns the bottom of the row starting at Altezza. It adds the tallest Height among fields
    ''' whose Top equals Altezza exactly, or returns Altezza if none match. Example: fields at Top
    ''' 10 with heights 30 and 60 give 70. It reads Top and Height, not the TopC and HeightC that
    ''' AllineaCampi assigns.
    ''' </summary>
    Public Function TopControllo(ByVal Altezza As Single) As Single
        Dim I As Integer
        Dim Temp As Integer

        'Trovo il campo con l'altezza massima.
        Temp = 0
        For I = 1 To UBound(ElencoCampiLocali)
            If (ElencoCampiLocali(I).Top = Altezza And ElencoCampiLocali(I).Height > Temp) Then
                Temp = ElencoCampiLocali(I).Height
            End If
        Next


        'Ritorno il top del rettangolo contenitore.
        TopControllo = Altezza + Temp
    End Function


    '******************************************************************************************
    '*** FUNZIONE: Allinea i campi sull'interfaccia in base alla larghezza.
    '******************************************************************************************
    Public Sub AllineaCampi()
        Dim AltColonna As Single
        Dim TopColonna As Single
        Dim AltControllo As Integer
        Dim PosLeft As Single
        Dim LarghezzaColonna As Single

        Try
            ' This is reset before the emptiness checks, so an empty section leaves it at 0 and
            ' does not touch the panel height.
            AltezzaMassima = 0
            'Controlli inziali per vedere se la maschera e' vuota.
            If IsNothing(ElencoCampiTotali) Then Exit Sub
            If IsNothing(ElencoCampiLocali) Then Exit Sub
            If UBound(ElencoCampiLocali) = 0 Then Exit Sub

            'Azzero il risultato.
            Rettangoli.Clear()

            ' Scrolling back to the top makes the positions assigned below count from the start of
            ' the content, not from the current scroll offset.
            Contenitore.AutoScrollPosition = New Point(0, 0)

            'Si recupera la lunghezza del panello contenitore che copre tutta la 
            'larghezza di tutta l'interfaccia.
            Dim LarghezzaPannello As Single
            LarghezzaPannello = Contenitore.ClientSize.Width

            ' TopColonna is the top of the row being filled and AltColonna the top of the last
            ' completed row; both start at a 10 px margin, or 0 in vertical grid mode.
            AltColonna = 10
            TopColonna = 10
            If (GrigliaVerticale) Then
                AltColonna = 0
                TopColonna = 0
            End If

            LarghezzaColonna = LarghezzaPannello
            AltControllo = AltezzaControlloStandard
            PosLeft = 0

            ' ResumeLayout sits in the Finally block, so layout resumes even if a field throws
            ' midway.
            Contenitore.SuspendLayout()
            Try
            Dim LarghezzaControllo As Single = 0
            Dim TotaleRiga As Boolean = False
            ' Null entries are skipped without moving PosLeft.
            For IndiceCampo As Integer = 1 To UBound(ElencoCampiLocali)
                Dim C As CCampoMobileDummy = ElencoCampiLocali(IndiceCampo)
                If Not IsNothing(C) Then
                    TotaleRiga = False
                    'Se è immagine o firma allora analizzo se non è stato già impostato.
                    C.Ridimensiona()

                    ' Images and signatures get twice the standard height. Full-width separators
                    ' and buttons get the standard height divided by 1.5, rounded by CInt, so a
                    ' standard of 30 gives 20.
                    If C.Campo.TipoCampo = CDati.TipoCampo.Immagine Or C.Campo.TipoCampo = CDati.TipoCampo.Firma Then
                        AltControllo = AltezzaControlloStandard * 2
                    Else
                        'In questo caso è un controllo normale.
                        'Calcolo delle dimensioni delle linee.
                        If (C.Campo.TipoCampo = CDati.TipoCampo.Separatore And C.Campo.Larghezza = CCampo.TipLarghezza.Totale) Then
                            AltControllo = CInt(AltezzaControlloStandard / 1.5)
                        ElseIf (C.Campo.TipoCampo = CDati.TipoCampo.Pulsante And C.Campo.Larghezza = CCampo.TipLarghezza.Totale) Then
                            AltControllo = CInt(AltezzaControlloStandard / 1.5)
                        Else

                            AltControllo = AltezzaControlloStandard

                        End If
                    End If
                    ' Totale takes the full panel width and may use its own nonzero, non-standard
                    ' Altezza. Mezzo, Quarto and Ottavo take a half, a quarter and an eighth. Any
                    ' other value fills the row. TotaleRiga marks a field that fills its row.
                    If C.Campo.Larghezza = CCampo.TipLarghezza.Totale Then
                        LarghezzaControllo = LarghezzaPannello
                        If (Not C.Campo.Altezza = 0) And (Not C.Campo.Altezza = AltezzaControlloStandard) Then
                            AltControllo = C.Campo.Altezza
                        End If
                        TotaleRiga = True
                    ElseIf C.Campo.Larghezza = CCampo.TipLarghezza.Mezzo Then
                        LarghezzaControllo = LarghezzaPannello / 2
                    ElseIf C.Campo.Larghezza = CCampo.TipLarghezza.Quarto Then
                        LarghezzaControllo = LarghezzaPannello / 4
                    ElseIf C.Campo.Larghezza = CCampo.TipLarghezza.Ottavo Then
                        LarghezzaControllo = LarghezzaPannello / 8
                    Else
                        LarghezzaControllo = LarghezzaPannello
                        TotaleRiga = True
                    End If
                    ' Vertical grid mode overrides the width and height chosen above. Outside it
                    ' the label is made visible again, so leaving the mode restores labels.
                    If (GrigliaVerticale) Then
                        LarghezzaControllo = LarghezzaPannello
                        TotaleRiga = True
                        If Not ((C.Campo.TipoCampo = CDati.TipoCampo.Separatore) Or (C.Campo.TipoCampo = CDati.TipoCampo.Pulsante)) Then
                            C.LabelControl2.Visible = False
                        End If
                        AltControllo = 25
                    Else
                        C.LabelControl2.Visible = True
                    End If
                    C.Etichetta = C.Campo.EtichettaCampo



                    ' A field that does not fit in the space left starts a new row 10 px below the
                    ' previous field's row. Example: with a 400 wide panel, PosLeft 300 and a
                    ' Mezzo of 200, 500 > 400 wraps. The first field never wraps, since PosLeft is
                    ' 0 and no width exceeds the panel, so IndiceCampo - 1 is at least 1 here.
                    If (PosLeft + LarghezzaControllo) > LarghezzaPannello Then

                        PosLeft = 0
                        TopColonna = TopControllo(ElencoCampiLocali(IndiceCampo - 1).TopC) + 10
                    End If

                    ' Each field is inset 10 px on both sides of its slot: a Quarto of 400 gets a
                    ' 100 slot, placed at PosLeft + 10 with width 80.
                    C.LeftC = CInt(PosLeft + 10)
                    C.WidthC = CInt(LarghezzaControllo - 20)
                    C.TopC = CInt(TopColonna)
                    C.HeightC = AltControllo

                    ' Each entry is a two-element array holding the field and its assigned bounds.
                    Rettangoli.Add(New Object() {C, New Rectangle(C.LeftC, C.TopC, C.WidthC, C.HeightC)})
                    PosLeft = PosLeft + LarghezzaControllo

                    ' The lowest extent uses the control's actual Height, not the HeightC just
                    ' assigned.
                    If (TopColonna + C.Height) > AltezzaMassima Then
                        AltezzaMassima = CInt(TopColonna + C.Height)
                    End If

                    ' An exactly filled row moves the next row 10 px below this row's bottom. For
                    ' the first field, its own TopC + HeightC is used instead of TopControllo.
                    ' Vertical grid mode removes the gap.
                    If PosLeft >= LarghezzaPannello Then
                        PosLeft = 0
                        If IndiceCampo > 1 Then
                            TopColonna = TopControllo(C.TopC) + 10
                        Else
                            TopColonna = C.TopC + C.HeightC + 10
                        End If

                        If (GrigliaVerticale) Then
                            TopColonna = TopColonna - 10

                        End If
                        'SECONDA PARTE
                        'Calcolo se il controllo è standard e se sullo stesso top ci sono più controlli ed eventualmente dimezzo la HEIGHT di questi.
                        'In questo caso non va bene perchè potrebbero esserci dei controlli con dimensioni a più righe.
                        'In questo caso non bisogna cambiare nulla.
                        Dim RigaAttiva As Boolean = True
                        For I = 1 To UBound(ElencoCampiLocali)
                            If ElencoCampiLocali(I).Top = C.TopC And (ElencoCampiLocali(I).Campo.TipoCampo <> CDati.TipoCampo.Separatore) _
                                    And (ElencoCampiLocali(I).Campo.TipoCampo <> CDati.TipoCampo.Pulsante) Then
                                RigaAttiva = False
                                Exit For
                            End If
                        Next
                        If RigaAttiva = True Then
                            Dim ListaCampi As New List(Of Integer)
                            Dim TopPadre As Boolean = False
                            For I = 1 To UBound(ElencoCampiLocali)
                                If ElencoCampiLocali(I).Top = AltColonna Then
                                    'Se è la prima volta allora reimposto il top in base ai controlli ridimensionati.                                                                        
                                    If TopPadre = False And TotaleRiga = False Then
                                        TopColonna = CSng(TopColonna - 10 - (ElencoCampiLocali(I).HeightC - ElencoCampiLocali(I).HeightC / 1.5))
                                        TopColonna = TopColonna + 10
                                        TopPadre = True
                                    End If
                                    ListaCampi.Add(I)
                                End If
                            Next
                            ' Shrinking applies only when more than one field shares that row and
                            ' the current field does not fill its row.
                            If ListaCampi.Count > 1 And TotaleRiga = False Then
                                For Each Indice As Integer In ListaCampi
                                    ElencoCampiLocali(Indice).HeightC = CInt(ElencoCampiLocali(Indice).HeightC / 1.5)
                                Next
                            End If
                        End If

                        ' The new row top becomes the reference for the next pass of this second
                        ' part.
                        AltColonna = TopColonna


                    End If

                End If
            Next
            Finally
                Contenitore.ResumeLayout()
            End Try

            ' A 20 px bottom margin is added before the panel is sized, and Refresh repaints the
            ' container.
            AltezzaMassima = AltezzaMassima + 20

            PannelloContenitore.Height = AltezzaMassima

            Contenitore.Refresh()

        Catch ex As Exception
            ' Only the message of any exception is passed to FM.VisualizzaErrore, and field
            ' positions already assigned stay as they are.
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Raised after each resize-driven realignment with this section as the argument;
    ''' CEDettaglioMobile handles it by recalculating its layout.
    ''' </summary>
    Public Delegate Sub RidimensionatoSchemaEventHandler(ByVal Schema As CESezioneMobile)
    Public Event RidimensionatoSchema As RidimensionatoSchemaEventHandler

    ''' <summary>
    ''' Repeats the emptiness guards of AllineaCampi. The order is realign, then notify listeners,
    ''' then repaint, and On Error Resume Next lets later steps run if an earlier one fails.
    ''' </summary>
    Private Sub CSchema_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If IsNothing(ElencoCampiTotali) Then Exit Sub
        If IsNothing(ElencoCampiLocali) Then Exit Sub
        If UBound(ElencoCampiLocali) = 0 Then Exit Sub

        On Error Resume Next
        AllineaCampi()
        RaiseEvent RidimensionatoSchema(Me)
        Invalidate()
    End Sub

    ''' <summary>
    ''' Copies slots 1 to UBound into a list and sorts it by Campo.Indice; OrderBy is stable, so
    ''' equal indices keep their order. It then rebuilds the array with slot 0 empty and takes
    ''' fields with Indice -10 off PannelloContenitore instead of keeping them.
    ''' </summary>
    Public Sub RiallineaIndiciCampi()
        Dim ListaCampi As List(Of CCampoMobileDummy) = New List(Of CCampoMobileDummy)
        Dim UltimoIndice As Integer
        For I = 1 To UBound(ElencoCampiLocali)
            ListaCampi.Add(ElencoCampiLocali(I))
        Next
        ListaCampi = ListaCampi.OrderBy(Function(x) x.Campo.Indice).ToList

        ReDim ElencoCampiLocali(0)

        Dim IndiceAttuale As Integer = 0
        For Each Campo As CCampoMobileDummy In ListaCampi
            If Campo.Campo.Indice <> -10 Then
                IndiceAttuale = UBound(ElencoCampiLocali) + 1
                ReDim Preserve ElencoCampiLocali(IndiceAttuale)
                ElencoCampiLocali(IndiceAttuale) = Campo
            Else
                PannelloContenitore.Controls.Remove(Campo)
            End If
        Next

        ' Renumbers by position from IndicePartenza and sets MODATT on each field whose Indice
        ' changed. Example: offset 100 and indices 5, -10, 3 become 101 for the field indexed 3
        ' and 102 for the one indexed 5, both flagged, while the -10 field is removed.
        UltimoIndice = 0
        For I = 1 To UBound(ElencoCampiLocali)
            If ElencoCampiLocali(I).Campo.Indice <> -10 Then
                UltimoIndice = IndicePartenza + I
                If ElencoCampiLocali(I).Campo.Indice <> UltimoIndice Then
                    ElencoCampiLocali(I).MODATT = True
                End If
                ElencoCampiLocali(I).Campo.Indice = UltimoIndice
            End If
        Next

        ' Realigns so that positions follow the new order.
        AllineaCampi()
    End Sub

    Private Sub Contenitore_Layout(sender As Object, e As LayoutEventArgs) Handles Contenitore.Layout
        ' Field widths come from ClientSize.Width, and the horizontal scrollbar is hidden on every
        ' layout pass.
        Contenitore.HorizontalScroll.Visible = False
    End Sub

    Private Sub Contenitore_MouseWheel(sender As Object, e As MouseEventArgs) Handles Contenitore.MouseWheel
        PosizioneSCROOL = Contenitore.VerticalScroll.Value
    End Sub

End Class
