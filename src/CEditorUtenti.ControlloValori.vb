' Validates the values typed into FSceltaSuVGriglia dialogs for a new cloud user, a new local user
' and a password change, and sets up the user editor's captions and state. Each Controlla method
' reads named values with F.Valore. On the first rule that fails, it shows a translated error
' through MMain.FM and returns with F.ValoriControllati set to False; a full pass leaves it True.
' The duplicate checks read the rows already held in CTabella1.TabellaDati and compare usernames,
' initials and display names. The uppercased YES, NO and PARTIAL labels are built from
' translations when the control is created.
Imports System.Windows.Forms.TreeView
Imports System.Drawing
Imports DevExpress.XtraTreeList
Imports Newtonsoft
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports DevExpress.XtraTreeList.Nodes

Partial Friend Class CEditorUtenti
    Inherits System.Windows.Forms.UserControl
    Implements IOpzioni

    Dim NodoRadice As TreeListNode = Nothing, NodoAttuale As TreeListNode = Nothing
    Dim ElencoNodi As New List(Of Object())
    Dim ValoreNodoPermesso As Double = 0
    Dim ValoreSI As String = UCase(MMain.NT.TR("YES"))
    Dim ValoreNO As String = UCase(MMain.NT.TR("NO"))
    Dim ValoreParziale As String = UCase(MMain.NT.TR("PARTIAL"))
    ''' <summary>
    ''' Both translations are combined before uppercasing, so with the translations Yes and Partial
    ''' the value is YES (PARTIAL).
    ''' </summary>
    Dim ValoreSIParziale As String = UCase(MMain.NT.TR("YES") & " (" & MMain.NT.TR("PARTIAL") & ")")
    Dim ValoreNOParziale As String = UCase(MMain.NT.TR("NO") & " (" & MMain.NT.TR("PARTIAL") & ")")

    Public ReadOnly Property MODATT As Boolean Implements IOpzioni.MODATT
        Get
            ' Mirrors CTabella1.MODATT, so it is True only when the user table reports a change.
            If CTabella1.MODATT = True Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' InitializeComponent must run first, because CTabella1, Albero and the columns it creates are
    ''' configured right after it.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Me.BackColor = MMain.NT.ColoreSfondo

        CTabella1.Sfondo = MMain.NT.ColoreSfondo
        CTabella1.AbilitaValueChanging = True

        Albero.Caption = MMain.NT.TR("PERMITS")
        TreeListColumn1.Caption = MMain.NT.TR("TABLES")
        TreeListColumn2.Caption = MMain.NT.TR("DISPLAYABLE")
        TreeListColumn3.Caption = MMain.NT.TR("EDITABLE")
        TreeListColumn4.Caption = MMain.NT.TR("ELIMINATED")
        TreeListColumn5.Caption = MMain.NT.TR("SYNCFORALL")
        TreeListColumn6.Caption = MMain.NT.TR("TABLESYNCSEL")
        TreeListColumn7.Caption = MMain.NT.TR("SCRIPTS")
        PictureBox1.Image = My.Resources.Resources.risk_128
        Label1.Text = MMain.NT.TR("ALLERTPERUSER")

    End Sub

    Public Sub ControllaNuovoUtenteCloud(ByVal F As FSceltaSuVGriglia)

        Dim Nome As String = F.Valore("NOME")
        Dim NOME2 As String = F.Valore("NOME2")
        Dim INIZIALI As String = F.Valore("INIZIALI")

        ' The values are marked valid up front, and each failed rule below sets this back to False
        ' before leaving.
        F.ValoriControllati = True
        If Nome = "" Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR(""))
            F.ValoriControllati = False
            Exit Sub
        End If

        ' This first match is exact and case-sensitive. A name that differs only in case is caught
        ' later by the uppercased list and is reported as DUPUSER instead.
        For Each R As DataRow In CTabella1.TabellaDati.Rows
            If R("username") = Nome Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("USERALREADYEX"))
                F.ValoriControllati = False
                Exit Sub
            End If
        Next

        ' Collects every existing username plus any non-empty initials and display name, all
        ' uppercased, so the new values are compared case-insensitively against all three kinds.
        Dim ElencoStringe As New List(Of String)
        For Each R As DataRow In CTabella1.TabellaDati.Rows
            ElencoStringe.Add(UCase(R("username")))
            If R("iniziali_utente") <> "" Then
                ElencoStringe.Add(UCase(R("iniziali_utente")))
            End If
            If R("nome_utente") <> "" Then
                ElencoStringe.Add(UCase(R("nome_utente")))
            End If
        Next
        ' The new user's own three values must also differ from one another. NOME2 and INIZIALI
        ' are compared only when both are filled in.
        If UCase(Nome) = UCase(NOME2) Or UCase(Nome) = UCase(INIZIALI) Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("DUPUSER"))
            F.ValoriControllati = False
            Exit Sub
        End If
        If INIZIALI <> "" And NOME2 <> "" Then
            If UCase(NOME2) = UCase(INIZIALI) Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("DUPUSER"))
                F.ValoriControllati = False
                Exit Sub
            End If
        End If

        ' Example: an existing row with initials MR rejects a new user whose NOME2 is mr.
        If ElencoStringe.Contains(UCase(Nome)) Or ElencoStringe.Contains(UCase(NOME2)) Or ElencoStringe.Contains(UCase(INIZIALI)) Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("DUPUSER"))
            F.ValoriControllati = False
            Exit Sub
        End If


    End Sub

    Public Sub ControllaNuovaPassword(ByVal F As FSceltaSuVGriglia)

        Dim P1 As String = F.Valore("P1")
        Dim P2 As String = F.Valore("P2")
        Dim P3 As String = F.Valore("P3")


        ' The current password check is skipped when P3 equals MMain.SuperPassword, or equals the
        ' white-label password when one is set. Otherwise P3 must be non-empty and match
        ' NT.Sistema.PassWordUtente through ControllaPassWordPHP. Or does not short-circuit, so
        ' that check also runs for an empty P3.
        If P3 <> MMain.SuperPassword And (MMain.WhiteLabelPassword = "" Or P3 <> MMain.WhiteLabelPassword) Then
            If P3 = "" Or MMain.NT.ControllaPassWordPHP(P3, MMain.NT.Sistema.PassWordUtente) = False Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("INCORACTUALPASS"))
                F.ValoriControllati = False
                Exit Sub
            End If
        End If

        ' The new password is checked only after the current password has passed.
        If P1 = "" Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("INSERTPASSWORDUSER"))
            F.ValoriControllati = False
            Exit Sub
        End If
        If P1 <> P2 Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("NOMATCHPASSWORD"))
            F.ValoriControllati = False
            Exit Sub
        End If

        F.ValoriControllati = True

    End Sub

    Public Sub ControllaNuovoUtenteLocale(ByVal F As FSceltaSuVGriglia)

        ' The username is lowercased before any check, so every later comparison sees the
        ' lowercase form.
        Dim NomeUtente As String = LCase(F.Valore("NOME"))
        Dim NomeUtente2 As String = F.Valore("NOME2")
        Dim Iniziali As String = F.Valore("INIZIALI")

        If NomeUtente = "" Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("INSERTNAMENEWUSER"))
            F.ValoriControllati = False
            Exit Sub
        End If
        If MMain.NT.IsCaratteriVietati(NomeUtente) = True Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("WRONGCHARUSERNAME"))
            F.ValoriControllati = False
            Exit Sub
        End If

        ' Closes and posts any open grid editor, so a value still being typed in CTabella1 is in
        ' TabellaDati before the duplicate scan.
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()

        For Each R As DataRow In CTabella1.TabellaDati.Rows
            If UCase(R("username")) = UCase(NomeUtente) Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("USERALREADYEX"))
                F.ValoriControllati = False
                Exit Sub
            End If
        Next

        Dim ElencoStringe As New List(Of String)
        For Each R As DataRow In CTabella1.TabellaDati.Rows
            ElencoStringe.Add(UCase(R("username")))
            If R("iniziali_utente") <> "" Then
                ElencoStringe.Add(UCase(R("iniziali_utente")))
            End If
            If R("nome_utente") <> "" Then
                ElencoStringe.Add(UCase(R("nome_utente")))
            End If
        Next
        ' This comparison is not uppercased: NomeUtente is already lowercase, while NOME2 and
        ' INIZIALI keep their typed case.
        If NomeUtente = NomeUtente2 Or NomeUtente = Iniziali Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("DUPUSER"))
            F.ValoriControllati = False
            Exit Sub
        End If

        If Iniziali <> "" And NomeUtente2 <> "" Then
            If UCase(NomeUtente2) = UCase(Iniziali) Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("DUPUSER"))
                F.ValoriControllati = False
                Exit Sub
            End If
        End If

        If ElencoStringe.Contains(UCase(NomeUtente)) Or ElencoStringe.Contains(UCase(NomeUtente2)) Or ElencoStringe.Contains(UCase(Iniziali)) Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("DUPUSER"))
            F.ValoriControllati = False
            Exit Sub
        End If

        ' A new local user has no current-password step. Only a non-empty P1 that matches P2 is
        ' required.
        Dim P1 As String = F.Valore("P1")
        Dim P2 As String = F.Valore("P2")

        If P1 = "" Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("INSERTPASSWORDUSER"))
            F.ValoriControllati = False
            Exit Sub
        End If
        If P1 <> P2 Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("NOMATCHPASSWORD"))
            F.ValoriControllati = False
            Exit Sub
        End If

        F.ValoriControllati = True

    End Sub

End Class
