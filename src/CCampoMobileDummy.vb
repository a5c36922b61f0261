''' <summary>
''' A placeholder control that stands for one data field in a mobile section layout. Setting Campo
''' styles its three labels from the field's type and Stile dictionary, and Ridimensiona lays them
''' out again on every resize. The mouse handlers reorder fields by drag: MouseDown swaps the
''' Schema's Contenitore for a still snapshot, MouseMove over Schema.Rettangoli picks a target
''' control and a side, and MouseUp renumbers Campo.Indice, calls RiallineaIndiciCampi, removes the
''' snapshot and restores the scroll. Schema must be set before any mouse event, and Campo before
''' Etichetta.
''' </summary>
Friend Class CCampoMobileDummy
    Public ColoreBordo As Color = MMain.NT.ColoreBordoControllo

    ' Rettangolo di Delimitazione del CCampoMobileDummy
    Private Sub BordoControllo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Runs on every paint, so a new ColoreBordo shows on the next repaint.
        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, ColoreBordo, ButtonBorderStyle.Solid)
    End Sub

    ''' <summary>
    ''' A drop sets this to True on each control whose Indice it shifts.
    ''' </summary>
    Private _MODATT As Boolean
    Public Property MODATT() As Boolean
        Get
            Return _MODATT
        End Get
        Set(ByVal value As Boolean)
            _MODATT = value
        End Set
    End Property

    Private _Schema As CESezioneMobile
    Public Property Schema() As CESezioneMobile
        Get
            Return _Schema
        End Get
        Set(ByVal value As CESezioneMobile)
            _Schema = value
        End Set
    End Property

    'Dichiarazione delle struttura Campo di appartenenza
    Private _Campo As CDati.CCampo = Nothing
    Public Property Campo() As CDati.CCampo
        Get
            Return _Campo
        End Get
        Set(ByVal value As CDati.CCampo)
            ' The value must not be Nothing. Its Stile must hold "CDT" and "TF", and also "CTE"
            ' unless the field is a separator or a button.
            _Campo = value

            LabelControl2.ForeColor = MMain.NT.COLORE(_Campo.Stile.Item("CDT"))

            'Gestione Stili Carattere
            Select Case _Campo.Stile.Item("TF")
                ' A TF value other than 0, 1 or 2 leaves the current font unchanged.
                Case 0
                    LabelControl2.Font = New Font(MMain.FontCampoMobile.Name, MMain.FontCampoMobile.Size)
                Case 1
                    LabelControl2.Font = New Font(MMain.FontCampoMobile.Name, MMain.FontCampoMobile.Size, FontStyle.Bold)
                Case 2
                    LabelControl2.Font = New Font(MMain.FontCampoMobile.Name, MMain.FontCampoMobile.Size, FontStyle.Italic)
            End Select

            ' Separators and buttons show only their label, left aligned in LabelControl2. Other
            ' fields show their name in brackets, for example NomeCampo "Codice" gives "[Codice]",
            ' with the placeholder text to its right.
            If (_Campo.TipoCampo = CDati.TipoCampo.Separatore) Or (_Campo.TipoCampo = CDati.TipoCampo.Pulsante) Then
                LabelControl1.Visible = False
                LabelControl3.Visible = False
                LabelControl2.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
                LabelControl2.Appearance.Font = MMain.FontCampoMobile
                LabelControl2.Text = _Campo.EtichettaCampo
            Else
                LabelControl2.Text = "[" + _Campo.NomeCampo + "]"

                'Gestione Colori Carattere
                LabelControl1.Appearance.ForeColor = MMain.NT.COLORE(_Campo.Stile.Item("CTE"))

                ' Puts the placeholder 5 pixels to the right of the bracketed name. Ridimensiona
                ' repeats this after moving LabelControl2.
                LabelControl3.Left = LabelControl2.Left + LabelControl2.Width + 5
                LabelControl3.Top = LabelControl2.Top

                If _Campo.Stile.ContainsKey("pho") Then
                    LabelControl3.Text = _Campo.Stile.Item("pho")
                Else
                    ' Clears any placeholder left over from a previous Campo.
                    LabelControl3.Text = ""
                End If

                If _Campo.Stile.ContainsKey("cpho") Then
                    LabelControl3.ForeColor = MMain.NT.COLORE(_Campo.Stile.Item("cpho"))
                End If

            End If

            ' Mandatory fields get a red label in LabelControl1.
            If _Campo.Obbligatorio Then
                LabelControl1.ForeColor = Color.Red
            End If
        End Set
    End Property

    Private _Etichetta As String = ""
    Public Property Etichetta() As String
        Get
            Return _Etichetta
        End Get
        Set(ByVal value As String)
            _Etichetta = value
            ' Reads Campo, so Campo must already be set. The text goes to LabelControl2 for
            ' separators and buttons, otherwise to LabelControl1.
            If Campo.TipoCampo = CDati.TipoCampo.Separatore Or Campo.TipoCampo = CDati.TipoCampo.Pulsante Then
                LabelControl2.Text = _Etichetta
            Else
                LabelControl1.Text = _Etichetta
            End If

        End Set
    End Property

    Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        LabelControl1.ForeColor = MMain.NT.ColoreEtichettaCampo

    End Sub

    ''' <summary>
    ''' Only stored here. Nothing in this class reads it.
    ''' </summary>
    Private _LEtichetta As Single = 0
    Public Property LEtichetta() As Single
        Get
            Return _LEtichetta
        End Get
        Set(ByVal value As Single)
            _LEtichetta = value
        End Set
    End Property

    ''' <summary>
    ''' LeftC, TopC, WidthC and HeightC wrap the control's own bounds. Changing the width or height
    ''' raises Resize and so runs Ridimensiona.
    ''' </summary>
    Public Property LeftC() As Integer
        Get
            Return Me.Left
        End Get
        Set(ByVal value As Integer)
            Me.Left = value
        End Set
    End Property

    Public Property TopC() As Integer
        Get
            Return Me.Top
        End Get
        Set(ByVal value As Integer)
            Me.Top = value
        End Set
    End Property

    Public Property WidthC() As Integer
        Get
            Return Me.Width
        End Get
        Set(ByVal value As Integer)
            Me.Width = value
        End Set
    End Property

    Public Property HeightC() As Integer
        Get
            Return Me.Height
        End Get
        Set(ByVal value As Integer)
            Me.Height = value
        End Set
    End Property


    Public Property AnchorC() As System.Windows.Forms.AnchorStyles
        Get
            Return Me.Anchor
        End Get
        Set(ByVal value As System.Windows.Forms.AnchorStyles)
            Me.Anchor = value
        End Set
    End Property

    Public Sub Ridimensiona()

        ' Until Campo is set, resizing does no layout.
        If Not IsNothing(Campo) Then

            If Not (Campo.TipoCampo = CDati.TipoCampo.Separatore) And Not (Campo.TipoCampo = CDati.TipoCampo.Pulsante) Then

                LabelControl2.Left = 5
                LabelControl2.Height = 26
                ' Keeps the 26-pixel label against the bottom edge with a 1-pixel gap. A height of
                ' 60 gives Top 33.
                LabelControl2.Top = Me.Height - LabelControl2.Height - 1

                LabelControl3.Left = LabelControl2.Left + LabelControl2.Width + 5
                LabelControl3.Top = LabelControl2.Top

                LabelControl1.Appearance.Options.UseTextOptions = True
                LabelControl1.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top

                PictureBox3.Left = Me.Width - PictureBox3.Width - 5
                ' Centres the menu picture vertically. With a height of 61 and a 16-pixel picture,
                ' 22.5 rounds to 22 under CInt's banker's rounding.
                PictureBox3.Top = CInt((Me.Height - PictureBox3.Height) / 2)

            Else

                LabelControl2.Left = 5
                ' Separators and buttons use the full height for their label.
                LabelControl2.Height = (Me.Height)
                LabelControl2.Top = 0

                PictureBox3.Left = Me.Width - PictureBox3.Width - 5
                PictureBox3.Top = CInt((Me.Height - PictureBox3.Height) / 2)

            End If

            LabelControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Left

        End If
    End Sub

    Private Sub CDummy_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Ridimensiona()
    End Sub

    Private Sub PictureBox3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox3.Click
        ' The picture opens this field's menu through Schema.Dettaglio, which gets the control
        ' itself.
        Schema.Dettaglio.CreaMenuCampo(Me)
    End Sub

    Private Sub CCampoMobileDummy_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown, LabelControl1.MouseDown, LabelControl2.MouseDown

        ' Inizio il Drag
        Dim bmp As Image = New Bitmap(Schema.Contenitore.Width, Schema.Contenitore.Height)
        ' Takes a snapshot of the whole container at its current size for the drag.
        Schema.Contenitore.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
        ' Disposes the previous snapshot so repeated drags do not keep old bitmaps.
        If Schema.ImmagineDRAG.Image IsNot Nothing Then Schema.ImmagineDRAG.Image.Dispose()
        Schema.ImmagineDRAG.Image = bmp
        Schema.ImmagineDRAG.Height = Schema.Contenitore.Height
        Schema.ImmagineDRAG.Width = Schema.Contenitore.Width
        ' Hides the live panel so that only the still image shows while dragging.
        Schema.PannelloContenitore.Visible = False

        Schema.Contenitore.Controls.Add(Schema.ImmagineDRAG)

        Schema.LineaDRAG.Visible = False

        Schema.CursoreDRAG.Text = _Campo.EtichettaCampo
        Schema.CursoreDRAG.Width = Me.Width
        Schema.CursoreDRAG.Height = Me.Height
        ' Semi-transparent red, alpha 50 of 255.
        Schema.CursoreDRAG.BackColor = Color.FromArgb(50, 255, 0, 0)

        ' Clears the target, so a click without a move changes no index.
        ControlloDRAG = Nothing

    End Sub

    ' Questo è l'oggetto controllo del mouse che trascino
    Private ControlloDRAG As CCampoMobileDummy = Nothing
    Private SinistroDRAG As Boolean = False

    Private Sub LabelControl2_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelControl1.MouseUp, LabelControl2.MouseUp, MyBase.MouseUp

        ' Saved first, because hiding and showing the panel can reset the scroll. It is restored
        ' at the end.
        Dim PosScroo As Single = Schema.PosizioneSCROOL

        If Not IsNothing(ControlloDRAG) Then

            ' Left drop: the list is walked from position 1, so element 0 is skipped. From the
            ' target onward every Indice goes up by 1, and the dragged field takes the target's
            ' old Indice. For example, a target at 4 followed by 5 and 6 becomes 5, 6 and 7, and
            ' the dragged field gets 4.
            If SinistroDRAG Then

                ' Inserisco il Campo trascinato a sinistra
                Dim ok As Boolean = False

                Dim IndiceBuono As Integer = ControlloDRAG.Campo.Indice

                For c As Integer = 1 To UBound(Schema.ElencoCampiLocali)
                    If Schema.ElencoCampiLocali(c).Equals(ControlloDRAG) Then ok = True
                    If ok Then
                        Schema.ElencoCampiLocali(c).Campo.Indice += 1
                        Schema.ElencoCampiLocali(c).MODATT = True
                    End If
                Next

                Campo.Indice = IndiceBuono
                Schema.RiallineaIndiciCampi()
            Else


                ' Inserisco il Campo trascinato a destra
                Dim ok As Boolean = False
                ' Right drop: the target keeps its Indice and the dragged field gets IndiceBuono +
                ' 1. The field listed just after the target moves up by 2 and the later ones by 1.
                ' RiallineaIndiciCampi then runs on the result.
                Dim IndiceBuono As Integer = ControlloDRAG.Campo.Indice
                Dim DeltaINDC As Integer = 1

                For c As Integer = 1 To UBound(Schema.ElencoCampiLocali)

                    If ok Then
                        Schema.ElencoCampiLocali(c).Campo.Indice += DeltaINDC
                        Schema.ElencoCampiLocali(c).MODATT = True
                        DeltaINDC = 1
                    End If

                    If Schema.ElencoCampiLocali(c).Equals(ControlloDRAG) Then
                        ok = True
                        DeltaINDC = 2
                    End If

                Next

                Campo.Indice = IndiceBuono + 1
                Schema.RiallineaIndiciCampi()

            End If

        End If

        ' Elimino l'Immagine dalla Contenitore
        Schema.Contenitore.Controls.Remove(Schema.ImmagineDRAG)
        Schema.PannelloContenitore.Visible = True


        ' Restores the vertical scroll saved before the drop. The Single is converted to Integer
        ' for the Point.
        Schema.Contenitore.AutoScrollPosition = New Point(0, PosScroo)

    End Sub


    Private Sub LabelControl2_MouseMove(sender As Object, e As MouseEventArgs) Handles LabelControl1.MouseMove, LabelControl2.MouseMove, MyBase.MouseMove


        ' Only a left-button drag moves the cursor or looks for a target.
        If e.Button = Windows.Forms.MouseButtons.Left Then

            ' Trova il controllo CCampoMobileDummy sotto il punto che non è questo
            ' Ti dice anche se meglio agganciarsi a destra o sinistra

            Dim PuntoAttuale As Point = Schema.ImmagineDRAG.PointToClient(Windows.Forms.Control.MousePosition)

            ' The cursor follows the mouse in the snapshot's client coordinates.
            Schema.CursoreDRAG.Left = PuntoAttuale.X
            Schema.CursoreDRAG.Top = PuntoAttuale.Y

            Schema.ImmagineDRAG.Refresh()

            Dim trovato As Boolean = False

            ' Each entry is read late-bound as a pair: (0) a field control and (1) its Rectangle
            ' in unscrolled coordinates. The rectangle's Y is shifted by the scroll position to
            ' match the on-screen point, and the dragged control itself is skipped.
            For Each analizzo As Object In Schema.Rettangoli

                Dim Rit As Rectangle = analizzo(1)
                Rit.Y -= Schema.PosizioneSCROOL

                If Rit.Contains(PuntoAttuale) And Not (analizzo(0).Equals(Me)) Then

                    ControlloDRAG = analizzo(0)

                    Schema.LineaDRAG.Top = CType(analizzo(1), Rectangle).Y - Schema.PosizioneSCROOL
                    Schema.LineaDRAG.Height = CType(analizzo(1), Rectangle).Height

                    Schema.LineaDRAG.Width = 5

                    ' Stabilisco se mi agancio a sinistra o a destra

                    If Math.Abs(CType(analizzo(1), Rectangle).X - PuntoAttuale.X) <= (CType(analizzo(1), Rectangle).X + CType(analizzo(1), Rectangle).Width - PuntoAttuale.X) Then
                        SinistroDRAG = True
                        Schema.LineaDRAG.Left = CType(analizzo(1), Rectangle).X
                    Else
                        SinistroDRAG = False
                        ' The marker is 5 pixels wide, so it sits just inside the right edge.
                        Schema.LineaDRAG.Left = CType(analizzo(1), Rectangle).X + CType(analizzo(1), Rectangle).Width - 5
                    End If

                    Schema.LineaDRAG.Visible = True

                    trovato = True
                    ' The first rectangle that contains the point wins.
                    Exit For

                End If

            Next

            ' With no hit, the marker is hidden and the target cleared, so MouseUp leaves every
            ' Indice as it is.
            If Not trovato Then
                Schema.LineaDRAG.Visible = False
                ControlloDRAG = Nothing
            End If


        End If


    End Sub


End Class
