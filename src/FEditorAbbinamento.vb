''' <summary>
''' Lets the user pick fields of a table and insert them as placeholders into a text editor.
''' Assigning NomeTabella fills the field picker CSelettoreCampo1 in up to three passes: braced
''' placeholders from other tables that list this table under "additionals_tables", bracketed
''' placeholders for the table's own fields (also offered in TextEdit1's list), and, in expression
''' mode, "sum([table.field])" entries for numeric fields of the table's own additional tables.
''' PerEspressioni and SoloTabella are read inside that setter, so they must be set before
''' NomeTabella. Clicking a picker row inserts its placeholder into Testo. Saving sets
''' AbbinamentoCorretto and closes the form.
''' </summary>
Friend Class FEditorAbbinamento
    ''' <summary>
    ''' Becomes True only in the Save handler, right before closing, so a caller can tell a save
    ''' from any other way of closing the form.
    ''' </summary>
    Public AbbinamentoCorretto As Boolean = False
    ''' <summary>
    ''' Expression mode: the NomeTabella setter keeps only numeric, currency and percentage fields
    ''' and adds summed fields from the additional tables.
    ''' </summary>
    Public PerEspressioni As Boolean = False
    ''' <summary>
    ''' When True, the setter skips the pass over other tables that reference this one.
    ''' </summary>
    Public SoloTabella As Boolean = False
    Public Sub New()

        InitializeComponent()
        LookAndFeel.SkinName = MMain.SkinFinestra

        BackColor = MMain.NT.ColoreSfondo
        TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo

        ' A zero height hides the first row of TableLayoutPanel3. The Save handler requires
        ' TextEdit1 to be filled only when this row's height is above zero.
        Me.TableLayoutPanel3.RowStyles(0).Height = 0

        Me.SimpleButton2.Text = MMain.NT.TR("SAVE")
        Me.SimpleButton1.Text = MMain.NT.TR("ACTIONS")

    End Sub
    Private _NomeTabella As String
    Private NodoAttuale As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
    Public Property NomeTabella As String
        Get
            Return _NomeTabella
        End Get
        Set(value As String)
            _NomeTabella = value
            ' The picker is emptied first, so assigning a new table name does not pile onto the
            ' rows of the previous one.
            Me.CSelettoreCampo1.ResettaTabella()
            Dim t As DataTable
            Dim AggiungiCampi As Boolean = False
            ' LIKE '%name%' matches any table whose param text merely contains the name. For
            ' example, "ord" also matches a param that mentions "orders". The loop below keeps a
            ' table only when one "additionals_tables" entry equals the name exactly.
            t = MMain.NT.Sistema.Tabella("SELECT tablename,[param] FROM so_tables WHERE [param] LIKE '%" & Replace(_NomeTabella, "'", "''") & "%' AND eli=0  ORDER BY tablename")
            Dim TipoDiCampo As CDati.TipoCampo
            If Me.SoloTabella = False Then
                For Each rigax As DataRow In t.Rows
                    Dim Param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(rigax("param"))
                    If Param.ContainsKey("additionals_tables") = True Then
                        ' Reset for each table, so a match found for the previous table does not
                        ' carry over.
                        AggiungiCampi = False
                        For Each p As Newtonsoft.Json.Linq.JValue In Param("additionals_tables")
                            If p.Value = _NomeTabella Then
                                AggiungiCampi = True
                                Exit For
                            End If
                        Next
                        If AggiungiCampi = True Then
                            Dim Trig As DataTable = MMain.NT.Sistema.Tabella("SELECT fieldname,fieldtype FROM so_fields WHERE tablename='" & Replace(CStr(rigax("tablename")), "'", "''") & "' AND eli=0 ORDER BY fieldname")
                            ' Each matching table gets its gguid and gguidp rows once, ahead of
                            ' its own fields.
                            Me.CSelettoreCampo1.AggiungiRiga(rigax("tablename"), "gguid", New Object() {"gguid", 0, "{gguid}"})
                            Me.CSelettoreCampo1.AggiungiRiga(rigax("tablename"), "gguidp", New Object() {"gguidp", 0, "{gguidp}"})
                            For Each rig2 As DataRow In Trig.Rows
                                ' Separator, button and Html fields get no picker row.
                                If rig2("fieldtype") <> CDati.TipoCampo.Separatore And rig2("fieldtype") <> CDati.TipoCampo.Pulsante And rig2("fieldtype") <> CDati.TipoCampo.Html Then
                                    ' Each row carries {name, 0, placeholder}. Element 2 is what
                                    ' the ClickRiga handler inserts. Fields of referencing tables
                                    ' use curly braces.
                                    Me.CSelettoreCampo1.AggiungiRiga(rigax("tablename"), rig2("fieldname"), New Object() {rig2("fieldname"), 0, "{" & rig2("fieldname") & "}"})
                                    ' Some field types add companion entries. For example, a File
                                    ' field "photo" gives "{photo}" plus "{file_photo}". A
                                    ' PosizioneGeografica field "pos" gives "{pos}", "{dat_pos}",
                                    ' "{lat_pos}" and "{lng_pos}".
                                    Select Case rig2("fieldtype")
                                        Case CDati.TipoCampo.File
                                            Me.CSelettoreCampo1.AggiungiRiga(rigax("tablename"), "file_" & rig2("fieldname"), New Object() {"file_" & rig2("fieldname"), 0, "{file_" & rig2("fieldname") & "}"})
                                        Case CDati.TipoCampo.Albero, CDati.TipoCampo.SottoTabella
                                            Me.CSelettoreCampo1.AggiungiRiga(rigax("tablename"), "gguid_" & rig2("fieldname"), New Object() {"gguid_" & rig2("fieldname"), 0, "{gguid_" & rig2("fieldname") & "}"})
                                        Case CDati.TipoCampo.PosizioneGeografica
                                            Me.CSelettoreCampo1.AggiungiRiga(rigax("tablename"), "dat_" & rig2("fieldname"), New Object() {"dat_" & rig2("fieldname"), 0, "{dat_" & rig2("fieldname") & "}"})
                                            Me.CSelettoreCampo1.AggiungiRiga(rigax("tablename"), "lat_" & rig2("fieldname"), New Object() {"lat_" & rig2("fieldname"), 0, "{lat_" & rig2("fieldname") & "}"})
                                            Me.CSelettoreCampo1.AggiungiRiga(rigax("tablename"), "lng_" & rig2("fieldname"), New Object() {"lng_" & rig2("fieldname"), 0, "{lng_" & rig2("fieldname") & "}"})
                                        Case CDati.TipoCampo.StatoDocumento
                                            Me.CSelettoreCampo1.AggiungiRiga(rigax("tablename"), "dat_" & rig2("fieldname"), New Object() {"dat_" & rig2("fieldname"), 0, "{dat_" & rig2("fieldname") & "}"})
                                    End Select
                                End If
                            Next

                        End If
                    End If
                Next
            End If

            t = MMain.NT.Sistema.Tabella("SELECT fieldname,fieldtype FROM so_fields WHERE tablename='" & Replace(_NomeTabella, "'", "''") & "' AND eli=0 ORDER BY fieldname")
            TipoDiCampo = CDati.TipoCampo.Nessuno
            ' Ensures the table's own gguid and gguidp rows are added once, and only when the
            ' table has at least one field and expression mode is off.
            Dim GiaAggiunti As Boolean = False
            For Each rigax As DataRow In t.Rows
                ' Fields are included by default. Expression mode switches to opt-in, so only the
                ' numeric kinds checked below get through.
                AggiungiCampi = True
                If Me.PerEspressioni = True Then
                    AggiungiCampi = False
                    TipoDiCampo = CInt(rigax("fieldtype"))
                    ' Allowed in expression mode: NumeroIntero, NumeroInteroBIG, NumeroVirgola,
                    ' plus Valuta and Percentuale on the next check.
                    If TipoDiCampo = CDati.TipoCampo.NumeroIntero Or TipoDiCampo = CDati.TipoCampo.NumeroInteroBIG Or TipoDiCampo = CDati.TipoCampo.NumeroVirgola Then
                        AggiungiCampi = True
                    End If
                    If TipoDiCampo = CDati.TipoCampo.Valuta Or TipoDiCampo = CDati.TipoCampo.Percentuale Then
                        AggiungiCampi = True
                    End If
                Else

                    TipoDiCampo = CInt(rigax("fieldtype"))
                    If GiaAggiunti = False Then
                        Me.CSelettoreCampo1.AggiungiRiga(NomeTabella, "gguid", New Object() {"gguid", 0, "{gguid}"})
                        Me.CSelettoreCampo1.AggiungiRiga(NomeTabella, "gguidp", New Object() {"gguidp", 0, "{gguidp}"})
                        GiaAggiunti = True
                    End If


                    If TipoDiCampo = CDati.TipoCampo.Separatore Then
                        AggiungiCampi = False
                    End If
                    If TipoDiCampo = CDati.TipoCampo.Pulsante Then
                        AggiungiCampi = False
                    End If
                    If TipoDiCampo = CDati.TipoCampo.Html Then
                        AggiungiCampi = False
                    End If
                End If


                If AggiungiCampi = True Then


                    ' The table's own fields use square brackets, for example "total" gives
                    ' "[total]", unlike the braces used for referencing tables. Each placeholder
                    ' is also added to TextEdit1's item list.
                    Me.CSelettoreCampo1.AggiungiRiga(NomeTabella, rigax("fieldname"), New Object() {rigax("fieldname"), 0, "[" & rigax("fieldname") & "]"})
                    Me.TextEdit1.Properties.Items.Add("[" & rigax("fieldname") & "]")
                    ' Same companion entries as in the first pass, in bracket form, and mirrored
                    ' into TextEdit1.
                    Select Case TipoDiCampo
                        Case CDati.TipoCampo.File
                            Me.CSelettoreCampo1.AggiungiRiga(NomeTabella, "file_" & rigax("fieldname"), New Object() {"file_" & rigax("fieldname"), 0, "[file_" & rigax("fieldname") & "]"})
                            Me.TextEdit1.Properties.Items.Add("[file_" & rigax("fieldname") & "]")
                        Case CDati.TipoCampo.SottoTabella, CDati.TipoCampo.Albero
                            Me.CSelettoreCampo1.AggiungiRiga(NomeTabella, "gguid_" & rigax("fieldname"), New Object() {"gguid_" & rigax("fieldname"), 0, "[gguid_" & rigax("fieldname") & "]"})
                            Me.TextEdit1.Properties.Items.Add("[gguid_" & rigax("fieldname") & "]")
                        Case CDati.TipoCampo.PosizioneGeografica
                            Me.CSelettoreCampo1.AggiungiRiga(NomeTabella, "dat_" & rigax("fieldname"), New Object() {"dat_" & rigax("fieldname"), 0, "[dat_" & rigax("fieldname") & "]"})
                            Me.CSelettoreCampo1.AggiungiRiga(NomeTabella, "lat_" & rigax("fieldname"), New Object() {"lat_" & rigax("fieldname"), 0, "[lat_" & rigax("fieldname") & "]"})
                            Me.CSelettoreCampo1.AggiungiRiga(NomeTabella, "lng_" & rigax("fieldname"), New Object() {"lng_" & rigax("fieldname"), 0, "[lng_" & rigax("fieldname") & "]"})
                            Me.TextEdit1.Properties.Items.Add("[dat_" & rigax("fieldname") & "]")
                            Me.TextEdit1.Properties.Items.Add("[lat_" & rigax("fieldname") & "]")
                            Me.TextEdit1.Properties.Items.Add("[lng_" & rigax("fieldname") & "]")
                        Case CDati.TipoCampo.StatoDocumento
                            Me.CSelettoreCampo1.AggiungiRiga(NomeTabella, "dat_" & rigax("fieldname"), New Object() {"dat_" & rigax("fieldname"), 0, "[dat_" & rigax("fieldname") & "]"})
                            Me.TextEdit1.Properties.Items.Add("[dat_" & rigax("fieldname") & "]")
                    End Select

                End If
            Next

            ' Expression mode only: reads this table's own "additionals_tables" and offers their
            ' numeric fields as aggregates.
            If PerEspressioni = True Then
                t = MMain.NT.Sistema.Tabella("SELECT tablename,[param] FROM so_tables WHERE tablename='" & Replace(_NomeTabella, "'", "''") & "' AND eli=0  ORDER BY tablename")
                For Each rigax As DataRow In t.Rows
                    Dim Param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(rigax("param"))
                    If Param.ContainsKey("additionals_tables") = True Then

                        For Each p As Newtonsoft.Json.Linq.JValue In Param("additionals_tables")
                            ' Each listed table's fields are looked up by the entry's value, with
                            ' quotes doubled like in the other queries.
                            Dim Trig As DataTable = MMain.NT.Sistema.Tabella("SELECT fieldname,fieldtype FROM so_fields WHERE tablename='" & Replace(CStr(p.Value), "'", "''") & "' AND eli=0 ORDER BY fieldname")
                            For Each rig2 As DataRow In Trig.Rows
                                AggiungiCampi = False
                                TipoDiCampo = CInt(rig2("fieldtype"))
                                If TipoDiCampo = CDati.TipoCampo.NumeroIntero Or TipoDiCampo = CDati.TipoCampo.NumeroInteroBIG Or TipoDiCampo = CDati.TipoCampo.NumeroVirgola Then
                                    AggiungiCampi = True
                                End If
                                If TipoDiCampo = CDati.TipoCampo.Valuta Or TipoDiCampo = CDati.TipoCampo.Percentuale Then
                                    AggiungiCampi = True
                                End If

                                If AggiungiCampi = True Then
                                    ' The row is grouped under the additional table's name, and
                                    ' its placeholder is an aggregate. For example, table "rows"
                                    ' with field "qty" gives "sum([rows.qty])".
                                    Me.CSelettoreCampo1.AggiungiRiga(p.Value, rig2("fieldname"), New Object() {rig2("fieldname"), 0, "sum([" & p.Value & "." & rig2("fieldname") & "])"})
                                End If

                            Next
                        Next
                    End If

                Next
            End If

            ' Called once, after all three passes have queued their rows.
            Me.CSelettoreCampo1.ApplicaTabella()
        End Set
    End Property

    Private Sub CSelettoreCampo1_ClickRiga(Selettore As CSelettoreCampo, Riga As DataRow, Oggetto() As Object) Handles CSelettoreCampo1.ClickRiga
        ' Inserts the clicked row's placeholder (element 2 of the row's object array) at Testo's
        ' current selection.
        Testo.Selection.Load(Oggetto(2), CType(16, TXTextControl.StringStreamType))

    End Sub

    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        ' TextEdit1 is only checked when the first row of TableLayoutPanel3 has been given a
        ' height. The constructor starts it at zero, so by default this check does not run.
        If Me.TableLayoutPanel3.RowStyles(0).Height > 0 Then
            If Me.TextEdit1.Text = "" Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("SELFIELDTOEDIT"))
                Return
            End If
        End If

        ' The flag is set before Close, so code that runs when the form closes already sees True.
        Me.AbbinamentoCorretto = True
        Me.Close()
    End Sub
End Class
