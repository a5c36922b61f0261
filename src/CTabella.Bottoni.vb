' Manages the button panel of a table control, plus the barcode setup and deferred deletions that
' go with it. Buttons added by verb are kept in the BottoniSpeciali dictionary and reached by that
' string. Built-in buttons are found by scanning PannelloBottoni.Buttons and comparing each Tag
' with a TipoBottone value. Verb buttons are tagged TipoBottone.Altro, so they also answer to the
' Tag-based accessors for that value. Assigning Dettaglio reads the table's BARCODE parameter, and
' EliminaRigheELI writes the rows queued in RigheEliminate to the database as logical deletions.
Imports Newtonsoft.Json
Imports DevExpress.XtraBars.Docking2010
Imports DevExpress.XtraEditors

Partial Friend Class CTabella
    Inherits System.Windows.Forms.UserControl



    ''' <summary>
    ''' A repeated verb is ignored, so the first caption and image stay. The caption is not drawn
    ''' but is reused as the tooltip.
    ''' </summary>
    Public Sub AggiungiBottone(Etichetta As String, Verbo As String, Immagine As Image)
        If BottoniSpeciali.ContainsKey(Verbo) = False Then
            Dim B As DevExpress.XtraBars.Docking2010.WindowsUIButton = New DevExpress.XtraBars.Docking2010.WindowsUIButton
            B.Caption = Etichetta
            ' Every verb button shares this Tag. Tag-based getters called with Altro return the
            ' first one in panel order, and the setters change all of them.
            B.Tag = TipoBottone.Altro
            B.UseCaption = False
            B.Image = Immagine
            B.ToolTip = Etichetta
            BottoniSpeciali.Add(Verbo, B)
            PannelloBottoni.Buttons.Add(B)
        End If
    End Sub

    ''' <summary>
    ''' This is the default property, so ctl(Tipo) reads or writes it. The setter keeps
    ''' EventiEsterni free of duplicates. Adding a kind that is already present, or removing one
    ''' that is absent, does nothing.
    ''' </summary>
    Default Public Property VaiSuEventoEsterno(Tipo As TipoBottone) As Boolean
        Get
            If EventiEsterni.Contains(Tipo) Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If value = False Then
                If EventiEsterni.Contains(Tipo) Then
                    EventiEsterni.Remove(Tipo)
                End If
            Else
                If EventiEsterni.Contains(Tipo) = False Then
                    EventiEsterni.Add(Tipo)
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' An unknown name reads as False and ignores writes, so False cannot tell a missing button
    ''' from a disabled one.
    ''' </summary>
    Public Property AbilitaBottone(NomeBottone As String) As Boolean
        Get
            If BottoniSpeciali.ContainsKey(NomeBottone) Then
                Return BottoniSpeciali.Item(NomeBottone).Enabled
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If BottoniSpeciali.ContainsKey(NomeBottone) Then
                BottoniSpeciali.Item(NomeBottone).Enabled = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same contract as the string-keyed AbilitaBottone: an unknown name reads False and writes are
    ''' dropped.
    ''' </summary>
    Public Property VisualizzaBottone(NomeBottone As String) As Boolean
        Get
            If BottoniSpeciali.ContainsKey(NomeBottone) Then
                Return BottoniSpeciali.Item(NomeBottone).Visible
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If BottoniSpeciali.ContainsKey(NomeBottone) Then
                BottoniSpeciali.Item(NomeBottone).Visible = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' The getter returns the first button whose Tag matches, or "" when none does. The setter
    ''' updates every match.
    ''' </summary>
    Public Property ToolTipBottone(Tipo As TipoBottone) As String
        Get
            For Each b As Object In PannelloBottoni.Buttons
                If TypeOf b Is DevExpress.XtraBars.Docking2010.WindowsUIButton Then
                    Dim wb As DevExpress.XtraBars.Docking2010.WindowsUIButton = b
                    If wb.Tag = Tipo Then
                        Return wb.ToolTip
                    End If
                End If
            Next
            Return ""
        End Get
        Set(value As String)
            For Each b As Object In PannelloBottoni.Buttons
                If TypeOf b Is DevExpress.XtraBars.Docking2010.WindowsUIButton Then
                    Dim wb As DevExpress.XtraBars.Docking2010.WindowsUIButton = b
                    If wb.Tag = Tipo Then
                        wb.ToolTip = value
                    End If
                End If
            Next
        End Set
    End Property


    ''' <summary>
    ''' This overload is chosen for a TipoBottone argument, while a String argument selects the
    ''' dictionary lookup. It returns the first match's state, or False when no button carries that
    ''' Tag.
    ''' </summary>
    Public Property AbilitaBottone(Tipo As TipoBottone) As Boolean
        Get
            For Each b As Object In PannelloBottoni.Buttons
                If TypeOf b Is DevExpress.XtraBars.Docking2010.WindowsUIButton Then
                    Dim wb As DevExpress.XtraBars.Docking2010.WindowsUIButton = b
                    If wb.Tag = Tipo Then
                        Return wb.Enabled
                    End If
                End If
            Next
            Return False
        End Get
        Set(value As Boolean)
            For Each b As Object In PannelloBottoni.Buttons
                If TypeOf b Is DevExpress.XtraBars.Docking2010.WindowsUIButton Then
                    Dim wb As DevExpress.XtraBars.Docking2010.WindowsUIButton = b
                    If wb.Tag = Tipo Then
                        wb.Enabled = value
                    End If
                End If
            Next

        End Set
    End Property

    ''' <summary>
    ''' Visibility follows the same rule: the first matching Tag is read, every match is written,
    ''' and False is returned when none is found.
    ''' </summary>
    Public Property VisualizzaBottone(Tipo As TipoBottone) As Boolean
        Get
            For Each b As Object In PannelloBottoni.Buttons
                If TypeOf b Is DevExpress.XtraBars.Docking2010.WindowsUIButton Then
                    Dim wb As DevExpress.XtraBars.Docking2010.WindowsUIButton = b
                    If wb.Tag = Tipo Then
                        Return wb.Visible
                    End If
                End If
            Next
            Return False
        End Get
        Set(value As Boolean)
            For Each b As Object In PannelloBottoni.Buttons
                If TypeOf b Is DevExpress.XtraBars.Docking2010.WindowsUIButton Then
                    Dim wb As DevExpress.XtraBars.Docking2010.WindowsUIButton = b
                    If wb.Tag = Tipo Then
                        wb.Visible = value
                    End If
                End If
            Next
        End Set
    End Property



    ''' <summary>
    ''' The barcode box is shown only when the detail is not Nothing, BARCODE is a JSON object, and
    ''' both FIELDSUB and FIELDQTA name columns in ElencoCampi. FIELDSEARCH is read but not checked.
    ''' Setting Nothing later does not hide a box that is already shown.
    ''' </summary>
    Public Property Dettaglio As IDettaglio Implements IControlloCampo.Dettaglio
        Get
            Return _Dettaglio
        End Get
        Set(value As IDettaglio)
            _Dettaglio = value
            If IsNothing(_Dettaglio) = False Then
                If _TabellaDB.Parametri.ContainsKey("BARCODE") Then
                    If TypeOf (_TabellaDB.Parametri("BARCODE")) Is Newtonsoft.Json.Linq.JObject Then
                        Dim VisualizzaInterfaccia As Boolean
                        VisualizzaInterfaccia = True
                        Dim JBARCODE As Newtonsoft.Json.Linq.JObject = _TabellaDB.Parametri("BARCODE")
                        CodiceBarre_CampoSottoTabella = MMain.NT.NPAR(JBARCODE.Item("FIELDSUB").ToString)
                        CodiceBarre_CampoRicerca = MMain.NT.NPAR(JBARCODE.Item("FIELDSEARCH").ToString)
                        CodiceBarre_CampoQta = MMain.NT.NPAR(JBARCODE.Item("FIELDQTA").ToString)
                        ' IFNEW is optional. When it is absent, CodiceBarre_Nuovo keeps whatever
                        ' value it had before.
                        If JBARCODE.TryGetValue("IFNEW", Nothing) Then
                            CodiceBarre_Nuovo = JBARCODE.Item("IFNEW")
                        End If
                        If CodiceBarre_CampoSottoTabella = "" Or ElencoCampi.ContainsKey(CodiceBarre_CampoSottoTabella) = False Then
                            VisualizzaInterfaccia = False
                        End If
                        If CodiceBarre_CampoQta = "" Or ElencoCampi.ContainsKey(CodiceBarre_CampoQta) = False Then
                            VisualizzaInterfaccia = False
                        End If

                        If VisualizzaInterfaccia Then
                            TextEdit1.Visible = True
                            ' Row 3 grows to 50 to make room for the text box. When the checks
                            ' fail, the row height is left unchanged.
                            TableLayoutPanel1.RowStyles.Item(3).Height = 50
                        End If

                    End If
                End If
            End If
        End Set
    End Property



    ''' <summary>
    ''' Handlers of PreEliminazioneRigheELI see the queue before any SQL runs. Rows are flagged
    ''' eli=1 and stamped with tid and user rather than deleted. On the first failed statement the
    ''' method returns False without clearing, so rows already updated stay queued and are updated
    ''' again on a retry.
    ''' </summary>
    Public Function EliminaRigheELI(ByRef errore As CPocketSell.CErrore) As Boolean
        Try
            RaiseEvent PreEliminazioneRigheELI(Me, RigheEliminate)
            For Each re In RigheEliminate
                ' Len > 6 also rules out an empty value. A row whose gguid is "abc" is skipped
                ' without SQL but is still removed by the Clear below.
                If re("gguid") <> "" And Len(re("gguid")) > 6 Then
                    Dim sql As String = ""
                    sql = "UPDATE " & Me._NomeTabella & " SET tid=" & MMain.NT.NTID & ","
                    sql = sql & "eli=1,"
                    ' Doubling single quotes keeps a user name or gguid containing an apostrophe
                    ' inside its SQL string literal.
                    sql = sql & "ut='" & Replace(MMain.NT.Sistema.NomeUtente, "'", "''") & "' WHERE gguid='" & Replace(CStr(re("gguid")), "'", "''") & "'"
                    If MMain.NT.Sistema.EseguiSQL(sql, errore, "247", False) = False Then
                        Return False
                    End If
                End If
            Next
            ' The queue is cleared only after every row has gone through, so a failure part way
            ' leaves it whole.
            RigheEliminate.Clear()
        Catch ex As Exception
            ' Any exception, including one thrown by an event handler, is reported as E172 with
            ' its message.
            errore.CodiceErrore = "E172"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function


End Class
