' Edits a single reminder: its date and time, title, description, recipient users, notification
' type with per-type parameters, repetition, end date and reminder lead time, all held in rows of
' one vertical grid. The constructor fills the grid's lists from the DB lookups and the user list.
' Callers then assign Tabella or Dettaglio, which reload users and date fields and write the
' record link into _Notifica. Assigning Notifica afterwards replaces that object and loads an
' existing reminder into the rows, so the order of these calls matters. Save and delete both set
' PromemoriaCorretto and close; the result is read back through Notifica. Each ListaUtenti entry
' holds what the user list shows at index 0, the key stored in Uta at index 1, and the value
' matched against the logged-in user's name at index 2.
Partial Friend Class FPromemoria

    ''' <summary>
    ''' Set only by the Dettaglio property. While it is not Nothing, the TabellaPadre setter keeps
    ''' the Open button hidden, and picking a date field copies that field's value into the date and
    ''' time rows.
    ''' </summary>
    Private _Dettaglio As IDettaglio = Nothing
    ''' <summary>
    ''' Becomes True only in the save and delete handlers, just before the form closes; it stays
    ''' False when the window is closed any other way.
    ''' </summary>
    Public PromemoriaCorretto As Boolean = False
    ''' <summary>
    ''' Replaced by DB.ElencoUTA in the constructor and again in the Tabella and Dettaglio setters.
    ''' It is the only table used to translate between displayed user names and stored keys.
    ''' </summary>
    Private ListaUtenti As New List(Of Object())
    ''' <summary>
    ''' Working reminder. Tabella and Dettaglio write link fields into it, ImpostaTipo reads its
    ''' Tipo and Parametri, and a successful save replaces it with a newly built object.
    ''' </summary>
    Private _Notifica As New CDati.CNotifica
    Private _TabellaPadre As String = ""
    Private _GGUIDPadre As String
    Private _TabellaDettaglio As String = ""
    Private _GGUIDDettaglio As String
    ''' <summary>
    ''' Loaded from the VALTEMP parameter by ImpostaTipo and written back as VALTEMP when a mail
    ''' reminder is saved; nothing in this form edits it.
    ''' </summary>
    Private ChiaviTemplate As New Newtonsoft.Json.Linq.JObject
    Public _Tabella As CTabella = Nothing

    ''' <summary>
    ''' Commits the open cell and checks that title and description are present. It then builds a
    ''' new CNotifica from the rows and the link fields of the current one, asks for confirmation
    ''' when the date is past, adds type-specific parameters and closes. Any exception is reported
    ''' with code E323, and the form stays open.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        Try
            'Salvo
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            'Controllo Titolo e Descrizione
            If row3.Properties.Value = "" Then
                FM.VisualizzaErrore(NT.TR("INSERTTITLEREMINDER"))
                Exit Sub
            End If
            If row4.Properties.Value = "" Then
                FM.VisualizzaErrore(NT.TR("INSERTDESCREMINDER"))
                Exit Sub
            End If
            ' A fresh object is filled so that _Notifica is replaced only after every check has
            ' passed; fields not copied here keep whatever a new CNotifica starts with.
            Dim N As New CDati.CNotifica
            N.GGUID = _Notifica.GGUID
            N.Titolo = row3.Properties.Value
            N.Descrizione = row4.Properties.Value
            ' Template fields get the same text as the plain ones. The Notifica setter fills rows
            ' 3 and 4 from the templates and then overwrites them with Titolo and Descrizione.
            N.TemplateTitolo = N.Titolo
            N.TemplateDescrizione = N.Descrizione
            N.Uta = UtaSelezionati()
            N.GGUIDPadre = _Notifica.GGUIDPadre
            N.TabellaPadre = _Notifica.TabellaPadre
            N.GGUIDDettaglio = _Notifica.GGUIDDettaglio
            N.TabellaDettaglio = _Notifica.TabellaDettaglio
            'aggiungo l'orario della enda
            Dim A As Date = row1.Properties.Value
            Dim B As Date = row2.Properties.Value
            Dim DataCompleta As New Date(A.Year, A.Month, A.Day, B.Hour, B.Minute, B.Second)
            N.Data = DataCompleta
            N.DataNotifica = N.Data
            N.CampoData = row.Properties.Value
            Dim Parametri As New Newtonsoft.Json.Linq.JObject
            ' Combo captions are turned back into numeric codes. These are the reverse of the
            ' index lookups the Notifica setter uses to show them.
            N.Tipo = DB.TipiNotificaTONumero(row6.Properties.Value)
            N.Ripetizione = DB.TipiRipetizioniTONumero(row7.Properties.Value)
            N.TempoPromemoria = DB.TipiTempoPromemoriaTONumero(row9.Properties.Value)
            ' The reminder moment is derived from the event time and the chosen lead-time code,
            ' and both are checked against the current time below.
            N.DataPromemoria = NT.CalcolaTempoPromemoria(N.DataNotifica, N.TempoPromemoria)
            ' A past event or reminder time is allowed only after the user confirms; answering No
            ' leaves the form open with nothing saved.
            If N.DataNotifica < Now Or (N.DataPromemoria < Now) Then
                If (NT.CBOX(NT.TR("DATENOTVALID"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No) Then Exit Sub
            End If


            N.DataFinoA = row8.Properties.Value


            ' Parametri keys per type are MAIL, IDTEMP and VALTEMP for Mail, and GGUID and TAP for
            ' ApriScheda. The other listed types get an empty object. ImpostaTipo reads the mail
            ' keys back.
            Select Case N.Tipo
                Case CDati.CNotifica.TipiNotifica.Mail
                    ' Values come from the child rows ImpostaTipo created under row6, found by
                    ' Tag. When a row is absent ValoreParametro returns an empty string, and CInt
                    ' of that throws into the E323 handler.
                    Parametri.Add("MAIL", ValoreParametro("INDIRIZZOMAIL").ToString)
                    Parametri.Add("IDTEMP", CInt(ValoreParametro("TEMPLATEID")))
                    Parametri.Add("VALTEMP", ChiaviTemplate)
                Case CDati.CNotifica.TipiNotifica.ApriScheda
                    Parametri.Add("GGUID", N.GGUIDDettaglio)
                    Parametri.Add("TAP", N.TabellaDettaglio)
                Case CDati.CNotifica.TipiNotifica.Nessuna
                Case CDati.CNotifica.TipiNotifica.Avviso
            End Select
            N.Parametri = Parametri

            PromemoriaCorretto = True
            _Notifica = N
            Me.Close()
        Catch ex As Exception
            Errore.CodiceErrore = "E323"
            Errore.MessaggioErrore = ex.Message
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End Try
    End Sub

    ''' <summary>
    ''' Loads a reminder into the grid. The user combo must already hold the names of ListaUtenti,
    ''' so Tabella or Dettaglio should be assigned first. Errors are shown, and the rows filled up
    ''' to that point stay as they are.
    ''' </summary>
    Public Property Notifica As CDati.CNotifica
        Set(value As CDati.CNotifica)
            Try
                _Notifica = value
                'Setto l'arera per l'eliminazione solo se è un dettaglio esistente
                If _Notifica.GGUID <> "" Then
                    TableLayoutPanel2.ColumnStyles(1).Width = 33
                    SimpleButton1.Visible = True
                    SimpleButton4.Margin = New Padding(7, 7, 7, 15)
                End If

                ' Goes through the properties rather than the fields, so the TabellaPadre setter
                ' can reveal the Open button.
                TabellaPadre = _Notifica.TabellaPadre
                GGUIDPadre = _Notifica.GGUIDPadre
                TabellaDettaglio = _Notifica.TabellaDettaglio
                GGUIDDettaglio = _Notifica.GGUIDDettaglio
                row.Properties.Value = _Notifica.CampoData
                row3.Properties.Value = _Notifica.TemplateTitolo
                row4.Properties.Value = _Notifica.TemplateDescrizione
                Dim Stringa As String = ""
                ' Each '|'-separated key is mapped through ListaUtenti (index 1 to index 0) and
                ' kept only if that name is an item of the checked combo; repeated keys are
                ' skipped. For example, keys "k1|k2|k1" with names N1 and N2 give "N1,N2". Keys
                ' without a match are dropped.
                Dim UTA() As String = Split(_Notifica.Uta, "|")
                Dim UTACaricate As New List(Of String)
                Dim UtaNome As String = ""
                For Each s In UTA
                    If Not UTACaricate.Contains(s) Then
                        UtaNome = ""
                        Dim UTAComplete As Object()
                        For Each UTAComplete In ListaUtenti
                            If s = UTAComplete(1) Then
                                UtaNome = UTAComplete(0)
                                Exit For
                            End If
                        Next

                        If UtaNome <> "" Then
                            Dim OUta As Object
                            For Each OUta In RepositoryItemCheckedComboBoxEdit1.Items
                                If OUta.ToString = UtaNome Then
                                    Stringa &= OUta.ToString & ","
                                    UTACaricate.Add(s)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Next
                ' Removes the trailing comma left by the loop; an empty result stays empty.
                If Stringa.Length > 0 Then Stringa = Mid(Stringa, 1, Len(Stringa) - 1)
                row5.Properties.Value = Stringa


                Dim A As Date = _Notifica.DataNotifica
                ' Row1 receives only the date at midnight and row2 the full timestamp; save later
                ' uses just the time part of row2.
                row1.Properties.Value = New Date(A.Year, A.Month, A.Day)
                row2.Properties.Value = A
                row3.Properties.Value = _Notifica.Titolo
                row4.Properties.Value = _Notifica.Descrizione
                ' TipiNotifica is indexed by the type code, and column 0 is its caption. The
                ' caption is added to the list when missing, because the constructor filters some
                ' types out and a loaded reminder must still show its own.
                row6.Properties.Value = DB.TipiNotifica(_Notifica.Tipo)(0)
                If Not RepositoryItemComboBox2.Items.Contains(row6.Properties.Value) Then RepositoryItemComboBox2.Items.Add(row6.Properties.Value)
                ' Ripetizione and TempoPromemoria are used directly as list positions, so they
                ' must lie within DB.TipiRipetizioni and DB.TipiTempoPromemoria.
                row7.Properties.Value = DB.TipiRipetizioni.Item(_Notifica.Ripetizione)
                row9.Properties.Value = DB.TipiTempoPromemoria(_Notifica.TempoPromemoria)
                If Not IsNothing(_Notifica.DataFinoA) Then
                    row8.Properties.Value = _Notifica.DataFinoA
                Else
                    row8.Properties.Value = Nothing
                End If
                ' Must run after Tipo is known; it rebuilds the parameter rows from
                ' _Notifica.Parametri.
                ImpostaTipo()
            Catch ex As Exception
                FM.VisualizzaErrore(ex.Message)
            End Try
        End Set
        Get
            Return _Notifica
        End Get
    End Property

    ''' <summary>
    ''' Reverse of the mapping in the Notifica setter. It splits the row5 text on commas, trims each
    ''' name, takes the key of the first ListaUtenti entry with that name, skips keys already added
    ''' and joins them with '|'. For example, "N1, N2" gives "k1|k2". Unknown names are ignored, and
    ''' an empty selection returns "".
    ''' </summary>
    Private Function UtaSelezionati() As String
        Dim ElencoUTASelezionati() As String = Split(row5.Properties.Value, ",")
        Dim Stringa As String = ""
        Dim UTAAggiunti As New List(Of String)
        For Each s In ElencoUTASelezionati
            For Each Utaa In ListaUtenti
                If Trim(s) = Utaa(0) And Not UTAAggiunti.Contains(Utaa(1)) Then
                    Stringa &= Utaa(1) & "|"
                    UTAAggiunti.Add(Utaa(1))
                    Exit For
                End If
            Next
        Next
        If Stringa.Length > 0 Then Stringa = Mid(Stringa, 1, Len(Stringa) - 1)
        Return Stringa
    End Function

    Public Property TabellaPadre As String
        Set(value As String)
            _TabellaPadre = value
            ' The Open button is only ever shown here, never hidden again, and only when no detail
            ' is attached.
            If _TabellaPadre <> "" And IsNothing(_Dettaglio) Then
                TableLayoutPanel2.ColumnStyles(0).Width = 33
                SimpleButton2.Visible = True
            End If
        End Set
        Get
            Return _TabellaPadre
        End Get
    End Property

    Public Property GGUIDPadre As String
        Set(value As String)
            _GGUIDPadre = value
        End Set
        Get
            Return _GGUIDPadre
        End Get
    End Property
    Public Property TabellaDettaglio As String
        Set(value As String)
            _TabellaDettaglio = value
        End Set
        Get
            Return _TabellaDettaglio
        End Get
    End Property

    Public Property GGUIDDettaglio As String
        Set(value As String)
            _GGUIDDettaglio = value
        End Set
        Get
            Return _GGUIDDettaglio
        End Get
    End Property

    ''' <summary>
    ''' Sets defaults and captions. If the user list cannot be loaded, the error is shown and the
    ''' constructor returns before filling the type lists, layout and captions.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        row1.Properties.Value = Now
        row2.Properties.Value = Now
        row3.Properties.Value = ""
        row4.Properties.Value = ""
        RepositoryItemCheckedComboBoxEdit1.Items.Clear()
        ' An empty table name is passed, giving the user list used before any Tabella or Dettaglio
        ' is assigned.
        ListaUtenti = DB.ElencoUTA("", NT.Sistema, Errore)
        If IsNothing(ListaUtenti) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Return
        End If


        ' Both loops put the logged-in user's display name into row5, so a new reminder starts
        ' addressed to that user. The second loop fills the checked combo that row5 edits.
        For Each U As Object() In ListaUtenti
            If U(2) = NT.Sistema.NomeUtente Then row5.Properties.Value = U(0)
            RepositoryItemComboBox5.Items.Add(U(0))
        Next

        For Each U As Object() In ListaUtenti
            If U(2) = NT.Sistema.NomeUtente Then row5.Properties.Value = U(0)
            RepositoryItemCheckedComboBoxEdit1.Items.Add(U(0))
        Next

        Dim CloudInserito As Boolean = True

        ' Only types whose column 2 is 0 are offered here, and Mail only when the system is
        ' cloud-based. Tabella and Dettaglio rebuild this list without the column 2 condition.
        For Each Parametri As Object() In DB.TipiNotifica
            CloudInserito = True
            If Parametri(1) = CDati.CNotifica.TipiNotifica.Mail And (Not NT.Sistema.Cloud) Then CloudInserito = False
            If Parametri(2) = 0 And CloudInserito Then RepositoryItemComboBox2.Items.Add(Parametri(0))
        Next
        ' The default type is the first TipiNotifica entry by position, regardless of the filter
        ' above.
        row6.Properties.Value = DB.TipiNotifica(0)(0)


        For Each Tipo As String In DB.TipiRipetizioni
            RepositoryItemComboBox3.Items.Add(Tipo)
        Next
        row7.Properties.Value = DB.TipiRipetizioni(0)

        For Each Tempo As String In DB.TipiTempoPromemoria
            RepositoryItemComboBox4.Items.Add(Tempo)
        Next
        row9.Properties.Value = DB.TipiTempoPromemoria(0)


        ' The date-field row stays hidden until Tabella or Dettaglio finds a date field. Both
        ' button columns start at zero width, so Save takes the whole row until Notifica or
        ' TabellaPadre widens them.
        row.Visible = False
        TableLayoutPanel2.ColumnStyles(0).Width = 0
        TableLayoutPanel2.ColumnStyles(1).Width = 0
        SimpleButton4.Margin = New Padding(15, 7, 15, 15)


        Me.BackColor = NT.ColoreSfondo
        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        TableLayoutPanel2.BackColor = NT.ColoreSfondo



        category.Properties.Caption = NT.TR("REMINDERDATE")
        row.Properties.Caption = NT.TR("CONNECTTOFIELD")
        row1.Properties.Caption = NT.TR("DATE")
        row2.Properties.Caption = NT.TR("HOUR")
        row9.Properties.Caption = NT.TR("REMEMBER")
        category1.Properties.Caption = NT.TR("EVENT")
        row3.Properties.Caption = NT.TR("TITLE")
        row4.Properties.Caption = NT.TR("DESCRIPTION")
        row5.Properties.Caption = NT.TR("USERS")
        category2.Properties.Caption = NT.TR("OPERATION")
        row6.Properties.Caption = NT.TR("TYPE")
        category3.Properties.Caption = NT.TR("RECURRENCE")
        row7.Properties.Caption = NT.TR("REPEAT")
        row8.Properties.Caption = NT.TR("UNTIL")
        SimpleButton1.Text = NT.TR("ELIMINATES")
        SimpleButton4.Text = NT.TR("SAVE")
        SimpleButton2.Text = NT.TR("OPEN")
        Me.Text = NT.TR("REMINDER")


    End Sub

    Private Sub VGridControl2_CellValueChanged(sender As Object, e As DevExpress.XtraVerticalGrid.Events.CellValueChangedEventArgs) Handles VGridControl2.CellValueChanged
    End Sub

    ''' <summary>
    ''' Runs while a cell is being changed, before the new value is committed. That is why row6 is
    ''' assigned e.Value explicitly before ImpostaTipo reads the type.
    ''' </summary>
    Private Sub VGridControl2_CellValueChanging(sender As Object, e As DevExpress.XtraVerticalGrid.Events.CellValueChangedEventArgs) Handles VGridControl2.CellValueChanging
        If e.Row.Equals(row) Then

            ' A date can be copied only when a detail is attached; with only Tabella set, choosing
            ' a field changes nothing else. The field key is taken from the chosen text through
            ' NT.NPAR.
            If Not IsNothing(_Dettaglio) Then
                Dim Campo As String = NT.NPAR(e.Value)
                Dim Data As Date = CDate(_Dettaglio.ElencoCampi.Item(Campo)(False))
                row1.Properties.Value = New Date(Data.Year, Data.Month, Data.Day)
                row2.Properties.Value = Data
            End If

        End If

        ' Switching type discards the parameter rows of the previous type and rebuilds them from
        ' _Notifica.Parametri, so values typed there but not saved are lost.
        If e.Row.Equals(row6) Then
            e.Row.ChildRows.Clear()
            row6.Properties.Value = e.Value
            _Notifica.Tipo = DB.TipiNotificaTONumero(e.Value)
            ImpostaTipo()
        End If
    End Sub

    ''' <summary>
    ''' Linear search of row6's child rows by Tag; returns an empty string when no row carries that
    ''' tag.
    ''' </summary>
    Private Function ValoreParametro(ByVal NomeParametro As String) As Object
        For Each r As DevExpress.XtraVerticalGrid.Rows.EditorRow In row6.ChildRows
            If r.Tag = NomeParametro Then
                Return r.Properties.Value
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Only Mail creates child rows: an address row tagged INDIRIZZOMAIL and an integer spin row
    ''' tagged TEMPLATEID limited to 0 through 32767. These tags must match the names the save
    ''' handler passes to ValoreParametro. The other types leave row6 without children.
    ''' </summary>
    Private Sub ImpostaTipo()
        row6.ChildRows.Clear()
        Select Case _Notifica.Tipo
            Case CDati.CNotifica.TipiNotifica.Mail
                Dim R As New DevExpress.XtraVerticalGrid.Rows.EditorRow
                R.Properties.Caption = NT.TR("ADDRESSMAIL")
                R.Height = 25
                R.Tag = "INDIRIZZOMAIL"
                R.Properties.Value = ""
                ' TryGetValue is used only to test whether the key exists; the value is then read
                ' through the indexer.
                If _Notifica.Parametri.TryGetValue("MAIL", Nothing) Then R.Properties.Value = _Notifica.Parametri("MAIL").ToString
                row6.ChildRows.Add(R)
                R = New DevExpress.XtraVerticalGrid.Rows.EditorRow
                R.Properties.Caption = NT.TR("TEMPLATEID")
                R.Height = 25
                R.Tag = "TEMPLATEID"
                Dim RISE As New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
                RISE.IsFloatValue = False
                RISE.MinValue = 0
                RISE.MaxValue = Short.MaxValue
                R.Properties.RowEdit = RISE
                R.Properties.Value = 0
                If _Notifica.Parametri.TryGetValue("IDTEMP", Nothing) Then R.Properties.Value = CInt(_Notifica.Parametri("IDTEMP"))
                ' Replaces ChiaviTemplate only when the reminder carries template keys; otherwise
                ' the previous object is kept.
                If _Notifica.Parametri.TryGetValue("VALTEMP", Nothing) Then ChiaviTemplate = CType(_Notifica.Parametri("VALTEMP"), Newtonsoft.Json.Linq.JObject)
                row6.ChildRows.Add(R)
            Case CDati.CNotifica.TipiNotifica.ApriScheda

            Case CDati.CNotifica.TipiNotifica.Avviso

            Case CDati.CNotifica.TipiNotifica.MailScheda

            Case CDati.CNotifica.TipiNotifica.StampaScheda

        End Select
    End Sub

    ''' <summary>
    ''' Nothing is ignored. It reloads users for this table and resets row5 to the current user's
    ''' name, or empty if that user is absent. It then links _Notifica to the grid's focused row
    ''' and, if the table has a detail, to that detail. It also offers its date fields and rebuilds
    ''' the type list.
    ''' </summary>
    Public Property Tabella As CTabella
        Set(value As CTabella)

            'Creo il Dettaglio
            If Not IsNothing(value) Then
                _Tabella = value
                RepositoryItemCheckedComboBoxEdit1.Items.Clear()
                ListaUtenti = DB.ElencoUTA(_Tabella.NomeTabella, NT.Sistema, Errore)
                If IsNothing(ListaUtenti) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Return
                End If
                row5.Properties.Value = ""
                For Each U As Object() In ListaUtenti
                    If U(2) = NT.Sistema.NomeUtente Then row5.Properties.Value = U(0)
                    RepositoryItemCheckedComboBoxEdit1.Items.Add(U(0))
                Next

                ' The parent GGUID is read from the gguid column of the row focused in the table's
                ' grid view at the moment of assignment.
                _Notifica.GGUIDPadre = CType(_Tabella.VistaGriglia.GetDataRow(_Tabella.VistaGriglia.FocusedRowHandle)("gguid"), String)
                _Notifica.TabellaPadre = _Tabella.NomeTabella

                If Not IsNothing(Tabella.Dettaglio) Then
                    _Notifica.TabellaDettaglio = Tabella.Dettaglio.NomeTabella
                    _Notifica.GGUIDDettaglio = Tabella.Dettaglio.GGUID
                End If

                ' The first pass only checks whether any date field exists, so the field list is
                ' cleared and the row shown only in that case. A field named Scadenza is listed as
                ' "[Scadenza]".
                Dim TrovatoCampoData As Boolean = False
                Dim Campi As New List(Of String)(_Tabella.ElencoCampi.Keys)
                For Each Campo As String In Campi
                    If _Tabella.ElencoCampi(Campo).TipoCampo = CDati.TipoCampo.Data Then
                        TrovatoCampoData = True
                        Exit For
                    End If
                Next
                If TrovatoCampoData Then
                    row.Visible = True
                    RepositoryItemComboBox1.Items.Clear()
                    For Each Campo As String In Campi
                        If _Tabella.ElencoCampi(Campo).TipoCampo = CDati.TipoCampo.Data Then RepositoryItemComboBox1.Items.Add("[" & Campo & "]")
                    Next
                End If


                RepositoryItemComboBox2.Items.Clear()
                Dim CloudInserito As Boolean = True
                For Each Parametri As Object() In DB.TipiNotifica
                    CloudInserito = True
                    If Parametri(1) = CDati.CNotifica.TipiNotifica.Mail And (Not NT.Sistema.Cloud) Then CloudInserito = False
                    If CloudInserito Then RepositoryItemComboBox2.Items.Add(Parametri(0))
                Next

            End If


        End Set
        Get
            Return _Tabella
        End Get
    End Property

    Public Property Descrizione As String
        Set(value As String)
            row4.Properties.Value = value
        End Set
        Get
            Return row4.Properties.Value
        End Get
    End Property

    Public Property Titolo As String
        Set(value As String)
            row3.Properties.Value = value
        End Set
        Get
            Return row3.Properties.Value
        End Get
    End Property

    ''' <summary>
    ''' Holds the chosen date field in its bracketed form, as listed by the Tabella and Dettaglio
    ''' setters.
    ''' </summary>
    Public Property CapoData As String
        Set(value As String)
            row.Properties.Value = value
        End Set
        Get
            Return row.Properties.Value
        End Get
    End Property


    ''' <summary>
    ''' Same steps as Tabella, but parent and detail link both point at the detail's own GGUID and
    ''' table. Because _Dettaglio is set here, assigning it before Notifica keeps the Open button
    ''' hidden.
    ''' </summary>
    Public Property Dettaglio As IDettaglio
        Set(value As IDettaglio)

            'Creo il Dettaglio
            If Not IsNothing(value) Then
                _Dettaglio = value
                RepositoryItemCheckedComboBoxEdit1.Items.Clear()
                ListaUtenti = DB.ElencoUTA(Dettaglio.NomeTabella, NT.Sistema, Errore)
                If IsNothing(ListaUtenti) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Return
                End If
                row5.Properties.Value = ""
                For Each U As Object() In ListaUtenti
                    If U(2) = NT.Sistema.NomeUtente Then row5.Properties.Value = U(0)
                    RepositoryItemCheckedComboBoxEdit1.Items.Add(U(0))
                Next

                _Notifica.GGUIDPadre = _Dettaglio.GGUID
                _Notifica.TabellaPadre = _Dettaglio.NomeTabella
                _Notifica.GGUIDDettaglio = _Dettaglio.GGUID
                _Notifica.TabellaDettaglio = _Dettaglio.NomeTabella

                Dim TrovatoCampoData As Boolean = False
                Dim Campi As New List(Of String)(_Dettaglio.ElencoCampi.Keys)
                For Each Campo As String In Campi

                    If _Dettaglio.ElencoCampi(Campo).TipoCampo = CDati.TipoCampo.Data Then
                        TrovatoCampoData = True
                        Exit For
                    End If
                Next
                If TrovatoCampoData Then
                    row.Visible = True
                    RepositoryItemComboBox1.Items.Clear()
                    For Each Campo As String In Campi
                        If _Dettaglio.ElencoCampi(Campo).TipoCampo = CDati.TipoCampo.Data Then RepositoryItemComboBox1.Items.Add("[" & Campo & "]")
                    Next
                End If

                RepositoryItemComboBox2.Items.Clear()
                ' Its starting value has no effect, since each pass resets it to True before
                ' testing.
                Dim CloudInserito As Boolean = False
                For Each Parametri As Object() In DB.TipiNotifica
                    CloudInserito = True
                    If Parametri(1) = CDati.CNotifica.TipiNotifica.Mail And (Not NT.Sistema.Cloud) Then CloudInserito = False
                    If CloudInserito Then RepositoryItemComboBox2.Items.Add(Parametri(0))
                Next

            End If

        End Set
        Get
            Return _Dettaglio
        End Get
    End Property
    ''' <summary>
    ''' After confirmation, it marks the current reminder with ELI = 1 and closes with
    ''' PromemoriaCorretto set. Unsaved edits in the rows are not copied into it.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        If NT.CBOX(NT.TR("ELIMINATES?"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Exit Sub
        _Notifica.ELI = 1
        PromemoriaCorretto = True
        Me.Close()
    End Sub

    Private Sub FPromemoria_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' _TabellaPadre changes only through the TabellaPadre property, which the Notifica setter
        ' calls. Without a parent table the field buttons are removed, so the template editor
        ' cannot be opened.
        If _TabellaPadre = "" Then RepositoryItemButtonEdit1.Buttons.Clear()
    End Sub

    ''' <summary>
    ''' Commits the current cell and opens FEditorAbbinamento on the focused row's text, scoped to
    ''' the parent table. The edited text is written back only if that dialog reports
    ''' AbbinamentoCorretto, and the dialog is disposed either way.
    ''' </summary>
    Private Sub RepositoryItemButtonEdit1_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles RepositoryItemButtonEdit1.ButtonClick
        VGridControl2.CloseEditor()
        VGridControl2.PostEditor()
        Dim RigaFocus As DevExpress.XtraVerticalGrid.Rows.EditorRow = VGridControl2.FocusedRow
        Dim FEA As New FEditorAbbinamento
        FEA.Text = NT.TR("TEMPLATEREMINDER")
        FEA.Label1.Text = RigaFocus.Properties.Caption
        FEA.Testo.Text = RigaFocus.Properties.Value
        FEA.PerEspressioni = False
        FEA.NomeTabella = _TabellaPadre
        FEA.ShowDialog()
        If FEA.AbbinamentoCorretto Then
            VGridControl2.BeginDataUpdate()
            RigaFocus.Properties.Value = FEA.Testo.Text
            VGridControl2.EndDataUpdate()
        End If
        FEA.Dispose()
        FEA = Nothing
    End Sub

    ''' <summary>
    ''' Uses the first module bound to the parent table that is not a welcome, dashboard or tool
    ''' module. It opens the parent record in a detail owned by this form and sets BloccaPromemoria
    ''' on it. If no module matches, an error naming the table is shown.
    ''' </summary>
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        Dim [MOD] As CDati.CModulo = Nothing
        For Each Modul As CDati.CModulo In FM.Moduli
            If Modul.NomeTabella = _TabellaPadre And Modul.TipoModulo <> CDati.TipoModulo.Benvenuto And Modul.TipoModulo <> CDati.TipoModulo.DashBoard And Modul.TipoModulo <> CDati.TipoModulo.Strumento Then
                [MOD] = Modul
                Exit For
            End If
        Next
        If Not IsNothing([MOD]) Then
            Dim DIA As IDettaglio = FM.AggiungiDettaglio(Me, _GGUIDPadre, [MOD], Nothing, Nothing, Errore)
            DIA.BloccaPromemoria = True
            If Errore.CodiceErrore <> "E000" Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
        Else
            FM.VisualizzaErrore(NT.TR("IMPOSSIBLECREATECARD") & " " & _TabellaPadre)
        End If
    End Sub
End Class
