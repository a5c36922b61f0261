' Shows the contents of a text file as a dashboard widget, and saves its title and a file path for
' each computer as JSON. The Parametri setter reads the saved paths and picks the one keyed by
' this computer's serial. It then calls AggiornaDati, which loads the file into MemoEdit1 once, on
' the UI thread. ImpostaParametri edits the title and path through a dialog and clears the loaded
' flag so the file is read again. It then saves the dashboard. The Parametri getter rebuilds PATH
' and TITLE from ListaPercorsi and Titolo each time it is read.
Imports Newtonsoft.Json.Linq

Friend Class CDTesto
    Implements IWidget
    Public Property VisualizzaBordo As Boolean Implements IWidget.VisualizzaBordo
        Get
            ' Reports a border only when the style is exactly Default; any other style reads as
            ' False.
            If (PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default) Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            ' Only the False branch changes the layout: it collapses row 1, hides Panel1, matches
            ' colours to the theme background and hides column 0 of TableLayoutPanel2; True sets
            ' the border style alone.
            If value = True Then
                PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default
            Else
                PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
                Me.TableLayoutPanel1.RowStyles(1).Height = 0
                Panel1.Visible = False
                Me.LabelControl1.BackColor = MMain.NT.ColoreSfondo
                Me.LabelControl2.BackColor = MMain.NT.ColoreSfondo
                TableLayoutPanel2.BackColor = MMain.NT.ColoreSfondo
                Me.LabelControl1.Font = New Font(Me.LabelControl1.Font.Name, 14)
                Me.LabelControl1.ForeColor = Color.Gray
                TableLayoutPanel2.ColumnStyles(0).Width = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same signature as AggiornaDati, so AggiornaDati can be passed to Invoke through it.
    ''' </summary>
    Public Delegate Sub CallBackAggiornaDati(ByVal NomeTabella As String)

    Public Sub AggiornaDati(NomeTabella As String) Implements IWidget.AggiornaDati
        If MemoEdit1.InvokeRequired Then
            ' Re-enters AggiornaDati through MMain.FM.Invoke, which runs it synchronously on the
            ' UI thread, where InvokeRequired is false.
            Dim x As New CallBackAggiornaDati(AddressOf AggiornaDati)
            MMain.FM.Invoke(x, New Object() {NomeTabella})
        Else
            ' An empty or nonexistent path clears and disables the memo; clearing Percorso leaves
            ' ListaPercorsi unchanged, so the saved path for this computer is still written back
            ' by the getter.
            If Percorso = "" Or Not IO.File.Exists(Percorso) Then
                Me.MemoEdit1.Text = ""
                Me.MemoEdit1.Enabled = False
                Percorso = ""
            Else
                ' The file is read only once; later calls keep the text already shown until
                ' ImpostaParametri clears VotoCaricato.
                If Not VotoCaricato Then
                    Resetta()
                    Me.MemoEdit1.Text = IO.File.ReadAllText(Percorso)
                    Me.MemoEdit1.Enabled = True
                    Me.LabelControl2.Text = ""
                    VotoCaricato = True
                End If
            End If
        End If
    End Sub

    Public ReadOnly Property TipoWidget As CDashBoard.TipoWidget = CDashBoard.TipoWidget.Testo Implements IWidget.TipoWidget

    Public Property NomeWidget As String = MMain.NT.TR("NOTE") Implements IWidget.NomeWidget

    Public Property Padre As CDashBoard Implements IWidget.Padre

    Public Property TagC As Object Implements IWidget.TagC
        Set(value As Object)
            Me.Tag = value
        End Set
        Get
            Return Me.Tag
        End Get
    End Property

    Public Property DockC As DockStyle Implements IWidget.DockC
        Get
            Return Me.Dock
        End Get
        Set(value As DockStyle)
            Me.Dock = value
        End Set
    End Property

    ''' <summary>
    ''' Path used on this computer only; the paths for every computer are kept in ListaPercorsi,
    ''' keyed by MMain.NT.SerialePC.
    ''' </summary>
    Public Percorso As String = ""
    Private VotoCaricato As Boolean = False

    Public Sub New()
        Me.InitializeComponent()
        Me.LabelControl1.Text = Titolo
    End Sub


    Private _Parametri As JObject = New JObject

    Private Titolo As String = MMain.NT.TR("TEXT")

    Private ListaPercorsi As New JObject

    Public Property Parametri As JObject Implements IWidget.Parametri
        Get
            ' JObject.Add throws on an existing key, so both keys are removed first; this lets the
            ' getter be read repeatedly.
            _Parametri.Remove("PATH")
            _Parametri.Remove("TITLE")
            _Parametri.Add("PATH", ListaPercorsi)
            _Parametri.Add("TITLE", Titolo)
            Return _Parametri
        End Get
        Set(value As JObject)
            _Parametri = value

            ' Any exception is swallowed and leaves the title label and memo unchanged; for
            ' example, a PATH without TITLE makes _Parametri("TITLE").ToString fail.
            Try
                If _Parametri.Count > 0 Then
                    ' Nothing is loaded unless the object holds a PATH key, whatever else it
                    ' contains.
                    If _Parametri.TryGetValue("PATH", Nothing) Then
                        If TypeOf _Parametri("PATH") Is JArray Then
                            Dim NOdes As JArray = _Parametri("PATH")

                            ' Each element overwrites Percorso, so the last element decides: with
                            ' [{A:"x"},{B:"y"}] on computer A, Percorso ends as "".
                            For Each x As JObject In NOdes
                                ListaPercorsi.Merge(x)
                                If x.TryGetValue(MMain.NT.SerialePC, Nothing) Then
                                    Percorso = x(MMain.NT.SerialePC).ToString()
                                Else
                                    Percorso = ""
                                End If
                            Next
                        End If
                        If TypeOf _Parametri("PATH") Is JObject Then
                            Dim NOde As JObject = _Parametri("PATH")
                            ' Every computer's entry is copied into ListaPercorsi so the getter
                            ' writes them back when saving.
                            ListaPercorsi.Merge(NOde)
                            If NOde.TryGetValue(MMain.NT.SerialePC, Nothing) Then
                                Percorso = NOde(MMain.NT.SerialePC).ToString()
                                ListaPercorsi(MMain.NT.SerialePC) = Percorso
                            Else
                                Percorso = ""
                            End If
                        End If
                        Titolo = _Parametri("TITLE").ToString
                        Me.LabelControl1.Text = MMain.NT.TRD(Titolo)
                        AggiornaDati("")
                    End If
                End If

            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Sub ImpostaParametri() Implements IWidget.ImpostaParametri
        Dim FV As New FSceltaSuVGriglia
        FV.Text = MMain.NT.TR("PARAMTEXT")
        FV.AggiungiRiga(MMain.NT.TR("TITLE"), "NOME", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
        FV.Valore("NOME") = Titolo
        FV.AggiungiRiga(MMain.NT.TR("PATH"), "PERCORSO", FSceltaSuVGriglia.TipoRiga.PercorsoFileTesto, Nothing)
        FV.Valore("PERCORSO") = Percorso
        FV.Height = 200
        FV.ShowDialog()
        ' Nothing changes if the dialog was closed with ChiusoConX set.
        If Not FV.ChiusoConX Then
            Titolo = FV.Valore("NOME")
            Me.LabelControl1.Text = MMain.NT.TRD(FV.Valore("NOME"))
            ' PATH is removed here so that the Add further down does not throw on a duplicate key.
            _Parametri.Remove("PATH")
            Percorso = FV.Valore("PERCORSO").ToString()

            ' Indexer assignment replaces this computer's entry; Add is used only when the key is
            ' absent, because Add throws on duplicates.
            If ListaPercorsi.TryGetValue(MMain.NT.SerialePC, Nothing) Then
                ListaPercorsi(MMain.NT.SerialePC) = Percorso
            Else
                ListaPercorsi.Add(MMain.NT.SerialePC, Percorso)
            End If
            _Parametri.Add("PATH", ListaPercorsi)
            ' Clearing the flag forces AggiornaDati to read the file at the new path before the
            ' dashboard is saved and synchronised.
            VotoCaricato = False
            AggiornaDati("")
            Padre.SalvaDashBoard(MMain.NT.Sistema.NomeUtente, True)
            MMain.FM.SincronizzaSilenzioso()

        End If
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Relies on TagC holding the hosting Panel, whose first child is this widget; the menu is
        ' built for that widget and panel.
        Dim P As Panel = Me.Tag
        Dim W As IWidget = P.Controls(0)
        MMain.FM.ResettaPopMenu()
        Me.Padre.CreaMenuWidget(W, P)
    End Sub

    Private Sub Resetta()
        Me.LabelControl2.Text = MMain.NT.TR("SETPARAM")
    End Sub

End Class
