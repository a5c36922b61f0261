Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraBars
Imports System.Windows.Forms
Imports DevExpress.XtraEditors

Imports DevExpress.XtraEditors.ButtonPanel
Imports DevExpress.XtraBars.Docking2010
Imports Zenrerex.CDati
Imports DevExpress.Utils
Imports DevExpress.XtraBars.Docking
Imports DevExpress.XtraEditors.Controls
Imports System.ComponentModel
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json

Partial Class CEditorVista
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The node chosen by the last click in the tree. New tables are added under it, and Remove
    ''' deletes it. Nothing means new tables go at the root.
    ''' </summary>
    Private NodoAttuale As TreeListNode = Nothing
    Private Shared ReadOnly FontNodoAttuale As New Font("Calibri", 10, FontStyle.Bold)
    Public Vista As CVista = Nothing
    Public ContenitoreVista As CVista = Nothing
    Public PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing

    Private TabellaCampi As New DataTable

    Private TabellaVisualizzazione As New DataTable

    ''' <summary>
    ''' Distinct table names in the tree, in depth-first order, rebuilt by CreaVista. CaricaDati
    ''' does its fill-down one table at a time in this order.
    ''' </summary>
    Public ElencoTabelle As New List(Of String)
    Public ElencoCampi As New List(Of String)

    ''' <summary>
    ''' Hosts the result grid. Its TabellaDati is Nothing when no field is shown, and CaricaDati
    ''' then does nothing.
    ''' </summary>
    Public WithEvents CTabella3 As New CTabella
    ''' <summary>
    ''' Part of the saved grid layout key in CreaTabellaPrincipale. Set it to the stored value
    ''' before Tabelle is assigned, or a fresh Guid will match no saved layout.
    ''' </summary>
    Private _GGUID As String = Guid.NewGuid.ToString

    Public Property GGUID As String
        Get
            Return _GGUID
        End Get
        Set(value As String)
            _GGUID = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the field list from the tree, then rebuilds the result columns. Earlier selections
    ''' and conditions come back from _Campi, not from the rows cleared here.
    ''' </summary>
    Public Sub CreaVista()
        TabellaCampi.Rows.Clear()
        ElencoTabelle.Clear()

        For Each NODO As DevExpress.XtraTreeList.Nodes.TreeListNode In Albero.Nodes
            ' A table that appears in several places in the tree adds its fields only once.
            If Not ElencoTabelle.Contains(NODO.Tag(1).ToString) Then
                InserisciCampiTabella(NODO)
            End If
        Next
        Griglia.DataSource = TabellaCampi
        ' Reads back the rows just bound, so _Campi holds the selection as it now stands in the
        ' grid.
        _Campi = Me.Campi
        CreaTabellaPrincipale()
    End Sub

    ''' <summary>
    ''' Fills the result grid. Each root table is loaded with its linked tables beneath it. Then
    ''' rows that only hold a child record are given the parent values from the row above.
    ''' </summary>
    Public Sub CaricaDati()
        Try
            Cursor = Cursors.WaitCursor
            If IsNothing(CTabella3.TabellaDati) Then
                Cursor = Cursors.Default
                Exit Sub
            End If

            CTabella3.TabellaDati.Rows.Clear()

            _Campi = Me.Campi
            For Each oObject As JObject In Me.Tabelle
                CreaRigaDato(Nothing, oObject, "", "", "", "")
            Next

            For Each tabella As String In ElencoTabelle
                Dim rigap As DataRow = Nothing
                For Each riga As DataRow In CTabella3.TabellaDati.Rows
                    ' Per-row trace, a JSON map from table name to link data. Example:
                    ' {"A":{"gguid":"g1","fname":"","fvalue":"","fname2":"","fvalue2":""},"B":{"gguid":"g7","fname":"gguidp","fvalue":"g1","fname2":"","fvalue2":""}}.
                    Dim Traccia As Dictionary(Of String, Dictionary(Of String, String)) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Dictionary(Of String, String)))(riga.Item("xxxxx_traccia_record"))
                    ' A missing table means CreaRigaDato put only a later child record in this
                    ' row, or that a parent table had no record here, so the table was never
                    ' read for this row. The first row has no row above it and is skipped.
                    If Not Traccia.ContainsKey(tabella) AndAlso Not IsNothing(rigap) Then
                        Dim TracciaP As Dictionary(Of String, Dictionary(Of String, String)) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Dictionary(Of String, String)))(rigap.Item("xxxxx_traccia_record"))
                        ' The row above lacks the table too when its parent table had no record
                        ' there either. There is nothing to copy, and rigap lacking it serves the
                        ' next row as well.
                        If Not TracciaP.ContainsKey(tabella) Then Continue For
                        ' This reads the entry for the table from the row above. Rows are walked
                        ' top to bottom, so a row filled on this pass serves the row after it.
                        Dim gguid As String = TracciaP(tabella)("gguid")
                        Dim fname As String = TracciaP(tabella)("fname")
                        Dim fvalue As String = TracciaP(tabella)("fvalue")

                        Dim fname2 As String = TracciaP(tabella)("fname2")
                        Dim fvalue2 As String = TracciaP(tabella)("fvalue2")

                        ' AGGIUNGIAMO ALLA RIGAP DEI CAMPI FITTIZI PER IL RECORD CORRENTE (gguidp)
                        For Each oObject As JObject In Me._Campi
                            ' Only the selected fields of this table are copied, using the
                            ' "table.field" column names.
                            If oObject.Item("tablename").ToString = tabella And CBool(oObject.Item("sel")) = True Then
                                riga.Item(oObject.Item("tablename").ToString & "." & oObject.Item("fieldname").ToString) = rigap.Item(oObject.Item("tablename").ToString & "." & oObject.Item("fieldname").ToString)
                            End If
                        Next


                        Dim nuovatraccia As New Dictionary(Of String, String)
                        ' The copied entry keeps the record and link fields of the row above.
                        nuovatraccia.Add("gguid", gguid)
                        nuovatraccia.Add("fname", fname)
                        nuovatraccia.Add("fvalue", fvalue)
                        nuovatraccia.Add("fname2", fname2)
                        nuovatraccia.Add("fvalue2", fvalue2)

                        Traccia.Add(tabella, nuovatraccia)

                        riga("xxxxx_traccia_record") = JsonConvert.SerializeObject(Traccia)
                    End If
                    rigap = riga
                Next

            Next
        Catch ex As Exception
            Cursor = Cursors.Default
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the records of one tree node, filtered by its conditions and by its link to the parent
    ''' record, then recurses into child nodes. Riga is the grid row of the parent record, or
    ''' Nothing at the root.
    ''' </summary>
    Public Sub CreaRigaDato(Riga As DataRow, OggettoTabella As JObject, CampoFiltro As String, CampoValore As String, CampoFiltro2 As String, CampoValore2 As String)
        Try
            Dim Sql As String = "SELECT * FROM " & OggettoTabella("tname").ToString & " WHERE arc<9000 AND eli =0"
            For Each oObject As JObject In _Campi
                ' A field adds a condition only when it has a non-zero code and a non-empty value.
                ' Fields that are only selected add no filter.
                If oObject.Item("tablename").ToString = OggettoTabella("tname").ToString AndAlso CInt(oObject.Item("tcond")) <> 0 And oObject.Item("cond").ToString <> "" Then
                    Sql &= " AND "

                    Sql &= oObject.Item("fieldname").ToString

                    Dim tipo As CDati.TipoCampo = CInt(oObject.Item("tfield"))
                    ' Valore is appended straight after the operator, so the string from
                    ' PreparaCampoXSQL stands as the whole SQL literal.
                    Dim valore1 As String = oObject.Item("cond").ToString        ' Mi serve per il .Like, se fosse una stringa
                    Dim Valore As String = oObject.Item("cond").ToString
                    Dim Valore2 As String = ""
                    If tipo = CDati.TipoCampo.Data Then
                        If CInt(oObject.Item("tcond")) = 7 Then
                            If Valore.Contains(",") Then
                                Dim valori As String() = Split(Valore, ",")
                                Valore = MMain.DB.PreparaCampoXSQL(tipo, MMain.NT.Sistema.TipoDB, valori(0))
                                Valore2 = MMain.DB.PreparaCampoXSQL(tipo, MMain.NT.Sistema.TipoDB, valori(1))
                            Else
                                Valore = MMain.DB.PreparaCampoXSQL(tipo, MMain.NT.Sistema.TipoDB, Valore)
                                Valore2 = MMain.DB.PreparaCampoXSQL(tipo, MMain.NT.Sistema.TipoDB, valore1)
                            End If
                        Else
                            Valore = MMain.DB.PreparaCampoXSQL(tipo, MMain.NT.Sistema.TipoDB, Valore)
                            Valore2 = MMain.DB.PreparaCampoXSQL(tipo, MMain.NT.Sistema.TipoDB, valore1)
                        End If
                    Else
                        Valore = MMain.DB.PreparaCampoXSQL(tipo, MMain.NT.Sistema.TipoDB, Valore)
                    End If

                    ' The codes are the tcond numbers written by Campi.
                    Select Case CInt(oObject.Item("tcond"))
                        Case 1
                            Sql &= " ="
                            Sql &= Valore
                        Case 2
                            Sql &= " <>"
                            Sql &= Valore
                        Case 3
                            Sql &= " <"
                            Sql &= Valore
                        Case 4
                            Sql &= " <="
                            Sql &= Valore
                        Case 5
                            Sql &= " >"
                            Sql &= Valore
                        Case 6
                            Sql &= " >="
                            Sql &= Valore
                        Case 7
                            Sql &= " BETWEEN " & Valore & " AND " & Valore2
                        Case 8
                            ' Quotes are doubled inside the pattern, for example O'Neil becomes
                            ' LIKE '%O''Neil%'.
                            Sql &= " LIKE '%" & Replace(valore1, "'", "''") & "%'"
                    End Select
                End If
            Next

            If CampoFiltro <> "" Then
                ' Sql already holds the WHERE of the base query, so the link filter is joined with
                ' AND.
                If Not Sql.Contains("WHERE") Then
                    ' Example: fname "gguidp" with parent value "g1" adds AND gguidp='g1'.
                    Sql &= " WHERE " & CampoFiltro & "='" & Replace(CampoValore, "'", "''") & "' "
                Else
                    Sql &= " AND " & CampoFiltro & "='" & Replace(CampoValore, "'", "''") & "' "
                End If
            End If

            ' Records come in IND order. Grid rows, and so the fill-down in CaricaDati, follow
            ' that order.
            Sql &= " ORDER BY IND"

            ' A Nothing result adds no rows and no trace entries.
            Dim dt As DataTable = MMain.NT.Sistema.Tabella(Sql)
            If Not IsNothing(dt) Then
                If dt.Rows.Count = 0 Then
                    If Not IsNothing(Riga) Then     ' Aggiungiamo nella traccia i dati per il record padre
                        Dim Traccia As Dictionary(Of String, Dictionary(Of String, String)) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Dictionary(Of String, String)))(Riga("xxxxx_traccia_record"))
                        ' Only the first record of a table goes into a row's trace.
                        If Not Traccia.ContainsKey(OggettoTabella("tname").ToString) Then
                            ' "X" marks that the parent has no record here. Because the table is
                            ' now in the trace, CaricaDati will not copy values from the row above
                            ' into this row.
                            Dim gguid As String = "X"
                            Dim fname As String = CampoFiltro
                            Dim fvalue As String = CampoValore

                            Dim fname2 As String = CampoFiltro2
                            Dim fvalue2 As String = CampoValore2


                            Dim nuovatraccia As New Dictionary(Of String, String)
                            nuovatraccia.Add("gguid", gguid)
                            nuovatraccia.Add("fname", fname)
                            nuovatraccia.Add("fvalue", fvalue)
                            nuovatraccia.Add("fname2", fname2)
                            nuovatraccia.Add("fvalue2", fvalue2)

                            Traccia.Add(OggettoTabella("tname").ToString, nuovatraccia)

                            Riga("xxxxx_traccia_record") = JsonConvert.SerializeObject(Traccia)
                        End If
                    End If

                Else
                    For Each row As DataRow In dt.Rows
                        If IsNothing(Riga) Then
                            ' A new grid row is made only for root records and for every child
                            ' record after the first. The first child record shares the parent's
                            ' row.
                            Riga = CTabella3.AggiungiRiga(True)

                            ' An empty JSON object, so the deserialize below gets an empty map and
                            ' not Nothing.
                            Riga("xxxxx_traccia_record") = "{}"  ' ora dobbiamo inserire la traccia del record
                        End If

                        ' AGGIUNGIAMO ALLA RIGA DEI CAMPI FITTIZI PER IL RECORD CORRENTE
                        For Each oObject As JObject In _Campi
                            If oObject.Item("tablename").ToString = OggettoTabella("tname").ToString And CBool(oObject.Item("sel")) = True Then
                                ' The column key is "table.field", as built in
                                ' CreaTabellaPrincipale. The value is read by plain field name
                                ' from the record.
                                Riga(oObject.Item("tablename").ToString & "." & oObject.Item("fieldname").ToString) = row(oObject.Item("fieldname").ToString)
                            End If
                        Next

                        Dim Traccia As Dictionary(Of String, Dictionary(Of String, String)) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Dictionary(Of String, String)))(Riga("xxxxx_traccia_record"))

                        If Not Traccia.ContainsKey(OggettoTabella("tname").ToString) Then

                            Dim gguid As String = row.Item("gguid")
                            Dim fname As String = CampoFiltro
                            Dim fvalue As String = CampoValore

                            Dim fname2 As String = CampoFiltro2
                            Dim fvalue2 As String = CampoValore2

                            Dim nuovatraccia As New Dictionary(Of String, String)
                            nuovatraccia.Add("gguid", gguid)
                            nuovatraccia.Add("fname", fname)
                            nuovatraccia.Add("fvalue", fvalue)
                            nuovatraccia.Add("fname2", fname2)
                            nuovatraccia.Add("fvalue2", fvalue2)

                            Traccia.Add(OggettoTabella("tname").ToString, nuovatraccia)

                            Riga("xxxxx_traccia_record") = JsonConvert.SerializeObject(Traccia)

                        End If

                        ' Per ogni Riga di Tabella , se ha dei nodi figli , creiamoli ricorsivamente

                        For Each fNODO As JObject In OggettoTabella.Item("snodes")
                            ' An empty fname loads the child table with no link filter.
                            If fNODO.Item("fname").ToString <> "" Then
                                Dim CampoGGUID As String = ""
                                Dim ValoreGGUID As String = ""
                                ' Link fields are named "gguid_" plus a column. Example:
                                ' "gguid_cliente" gives CampoGGUID "cliente" and reads column
                                ' "cliente" of this record.
                                If Mid(fNODO.Item("fname").ToString, 1, 6) = "gguid_" Then
                                    CampoGGUID = Mid(fNODO.Item("fname").ToString, 7)
                                    ValoreGGUID = row(Mid(fNODO.Item("fname").ToString, 7))
                                End If
                                ' The child is filtered on its fname column, equal to this
                                ' record's value of the fvalue column.
                                Me.CreaRigaDato(Riga, fNODO, fNODO.Item("fname").ToString, row(fNODO.Item("fvalue").ToString), CampoGGUID, ValoreGGUID)
                            Else
                                Me.CreaRigaDato(Riga, fNODO, "", "", "", "")
                            End If
                        Next

                        ' Clearing Riga makes the next record of this table start its own grid
                        ' row.
                        Riga = Nothing
                    Next

                End If
            End If
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the result columns, one per selected and visible field, with saved widths and order
    ''' applied. Vista and its VoceMenu.Modulo must be set before this runs.
    ''' </summary>
    Public Sub CreaTabellaPrincipale()
        CTabella3.VistaGriglia.Columns.Clear()

        _Campi = Me.Campi
        ' Example key: module gguid "M1" and view "V1" give "M1-V1".
        CTabella3._NomeTabella = Vista.VoceMenu.Modulo.GGUIDModulo & "-" & _GGUID

        TabellaVisualizzazione = New DataTable

        Dim dc As New DataColumn

        dc = New DataColumn
        dc.ColumnName = "xxxxx_traccia_record"
        dc.DataType = System.Type.GetType("System.String")
        TabellaVisualizzazione.Columns.Add(dc)


        Dim FormaG As New Newtonsoft.Json.Linq.JArray
        Dim keyslist As New List(Of String)(MMain.NT.Sistema.FormeGriglie.Keys)
        For Each chiave As String In keyslist
            ' Saved layout keys are compared on the part before the first "|", and the first match
            ' wins.
            If Split(chiave, "|")(0) = CTabella3._NomeTabella Then
                FormaG = MMain.NT.Sistema.FormeGriglie(chiave)
                Exit For
            End If
        Next
        ElencoCampi.Clear()
        For Each NomeT As String In ElencoTabelle
            Dim CT As CDati.CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, NomeT)
            ' Tables that NPER rejects add no columns, even when their fields are selected.
            If MMain.NT.NPER(CT.Visualizzabile) Then

                For Each oObject As JObject In _Campi
                    If oObject.Item("tablename").ToString = CT.NomeTabella And CBool(oObject.Item("sel")) = True Then
                        ' The same "table.field" pair is added only once.
                        If Not ElencoCampi.Contains(oObject.Item("tablename").ToString & "." & oObject.Item("fieldname").ToString) Then
                            Dim Campo As CDati.CCampo = CT.Campi(oObject.Item("fieldname").ToString)
                            If MMain.NT.NPER(Campo.Visualizzabile) Then

                                For Each oOBJF As JObject In FormaG
                                    ' Layout entries are matched by field name only, so same-named
                                    ' fields in different tables take the same entry.
                                    If oOBJF.Item("NC").ToString = Campo.NomeCampo Then
                                        Campo.IndiceColonna = CInt(oOBJF.Item("IN"))
                                        Campo.VisualizzaColonna = MMain.NT.CONVBO(CInt(oOBJF.Item("VS")))
                                        Campo.LarghezzaColonna = CInt(oOBJF.Item("WD"))
                                        ' A sort order is applied only when the entry has "SO".
                                        If Not oOBJF.TryGetValue("SO", Nothing) Then
                                        Else
                                            Campo.Ordinamento = CInt(oOBJF.Item("SO"))
                                        End If
                                        Exit For
                                    End If
                                Next


                                Dim GC As DevExpress.XtraGrid.Columns.GridColumn = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella3.VistaGriglia, CTabella3, Campo, False, Errore, False)
                                ' The field name is changed to "table.field" so the column binds
                                ' to TabellaVisualizzazione.
                                GC.FieldName = oObject.Item("tablename").ToString & "." & oObject.Item("fieldname").ToString
                                GC.Caption = MMain.NT.TRD(Campo.EtichettaCampo2) & vbCrLf & "(" & CT.EtichettaTabella & ")"


                                MMain.DB.CreaColonnaDataTable(TabellaVisualizzazione, oObject.Item("tablename").ToString & "." & oObject.Item("fieldname").ToString, Campo.TipoCampo)

                                ElencoCampi.Add(oObject.Item("tablename").ToString & "." & oObject.Item("fieldname").ToString)

                            End If
                        End If
                    End If
                Next
            End If
        Next
        ' With no columns, TabellaDati is Nothing, and CaricaDati stops at its first check.
        If CTabella3.VistaGriglia.Columns.Count = 0 Then
            CTabella3.TabellaDati = Nothing
            Exit Sub
        End If
        CTabella3.TabellaDati = TabellaVisualizzazione

    End Sub

    ''' <summary>
    ''' Adds the listable fields of a node's table, then recurses into its child nodes, depth first.
    ''' If CT is Nothing, neither the table nor its children are listed.
    ''' </summary>
    Private Sub InserisciCampiTabella(nodo As TreeListNode)

        Dim CT As CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, nodo.Tag(1).ToString)

        If Not IsNothing(CT) Then
            For Each cn As String In CT.ListaCampi

                Dim Pemetti7 As Boolean = True
                ' Separator, button, image, signature, file, HTML and position fields are never
                ' offered.
                If CT.Campi(cn).TipoCampo = CDati.TipoCampo.Separatore Then
                    Pemetti7 = False
                End If
                If CT.Campi(cn).TipoCampo = CDati.TipoCampo.Pulsante Then
                    Pemetti7 = False
                End If
                If CT.Campi(cn).TipoCampo = CDati.TipoCampo.Immagine Then
                    Pemetti7 = False
                End If
                If CT.Campi(cn).TipoCampo = CDati.TipoCampo.Firma Then
                    Pemetti7 = False
                End If
                If CT.Campi(cn).TipoCampo = CDati.TipoCampo.File Then
                    Pemetti7 = False
                End If
                If CT.Campi(cn).TipoCampo = CDati.TipoCampo.Html Then
                    Pemetti7 = False
                End If
                If CT.Campi(cn).TipoCampo = CDati.TipoCampo.PosizioneGeografica Then
                    Pemetti7 = False
                End If
                If Pemetti7 Then
                    Dim riga As DataRow = Me.TabellaCampi.NewRow
                    riga.Item("tablename") = CT.NomeTabella
                    riga.Item("fieldname") = cn
                    riga.Item("tipocampo") = CT.Campi(cn).TipoCampo
                    riga.Item("etichettacampo") = CT.Campi(cn).EtichettaCampo
                    riga.Item("gguid") = CT.Campi(cn).GGUID
                    riga.Item("seleziona") = False
                    riga.Item("condizione") = ""
                    riga.Item("tipocondizione") = ""

                    ' Restores selection and condition from _Campi, taking the first matching
                    ' entry. The stored number is turned back into the translated label.
                    For Each oObject As JObject In _Campi
                        If oObject.Item("tablename").ToString = riga.Item("tablename") And oObject.Item("fieldname").ToString = riga.Item("fieldname") Then
                            riga.Item("seleziona") = CBool(oObject.Item("sel"))
                            riga.Item("condizione") = oObject.Item("cond").ToString
                            Select Case CInt(oObject.Item("tcond"))
                                Case 0
                                    riga.Item("tipocondizione") = MMain.NT.TR("NOTHINGB")
                                Case 1
                                    riga.Item("tipocondizione") = MMain.NT.TR("EQUAL")
                                Case 2
                                    riga.Item("tipocondizione") = MMain.NT.TR("NOTEQUAL")
                                Case 3
                                    riga.Item("tipocondizione") = MMain.NT.TR("MIN")
                                Case 4
                                    riga.Item("tipocondizione") = MMain.NT.TR("MINEQUAL")
                                Case 5
                                    riga.Item("tipocondizione") = MMain.NT.TR("MAX")
                                Case 6
                                    riga.Item("tipocondizione") = MMain.NT.TR("MAXEQUAL")
                                Case 7
                                    riga.Item("tipocondizione") = MMain.NT.TR("BETWEEN")
                                Case 8
                                    riga.Item("tipocondizione") = MMain.NT.TR("CONTAIN")
                            End Select
                            Exit For
                        End If
                    Next

                    Me.TabellaCampi.Rows.Add(riga)
                End If
            Next
            ' The table is listed only after its own fields, so a child node naming the same table
            ' is skipped.
            ElencoTabelle.Add(CT.NomeTabella)
            For Each nodo1 As TreeListNode In nodo.Nodes
                If Not ElencoTabelle.Contains(nodo1.Tag(1).ToString) Then
                    InserisciCampiTabella(nodo1)
                End If
            Next

        End If

    End Sub

    Private _VistaEditazione As Boolean = False

    ''' <summary>
    ''' Switches between the result page and the editing page. Tab headers are hidden, so this is
    ''' the only switch.
    ''' </summary>
    Public Property VistaEditazione As Boolean
        Get
            Return _VistaEditazione
        End Get
        Set(value As Boolean)
            _VistaEditazione = value
            If value = True Then
                XtraTabControl1.SelectedTabPage = XtraTabPage2
            Else
                XtraTabControl1.SelectedTabPage = XtraTabPage1
            End If
        End Set
    End Property

    Public Sub New()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        XtraTabControl1.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False
        XtraTabControl1.SelectedTabPage = XtraTabPage1

        Dim dc As New DataColumn
        dc = New DataColumn
        dc.ColumnName = "tablename"
        dc.DataType = System.Type.GetType("System.String")
        Me.TabellaCampi.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "gguid"
        dc.DataType = System.Type.GetType("System.String")
        Me.TabellaCampi.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "fieldname"
        dc.DataType = System.Type.GetType("System.String")
        Me.TabellaCampi.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "tipocampo"
        dc.DataType = System.Type.GetType("System.Int32")
        Me.TabellaCampi.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "etichettacampo"
        dc.DataType = System.Type.GetType("System.String")
        Me.TabellaCampi.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "tipocondizione"
        dc.DataType = System.Type.GetType("System.String")
        Me.TabellaCampi.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "seleziona"
        dc.DataType = System.Type.GetType("System.Boolean")
        Me.TabellaCampi.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "condizione"
        dc.DataType = System.Type.GetType("System.String")
        Me.TabellaCampi.Columns.Add(dc)

        CTabella3.VisualizzaBottoni = False
        CTabella3.VisualizzaBottoniSettaggi = False
        XtraTabPage1.Controls.Add(CTabella3)

        CTabella3.Dock = DockStyle.Fill
        CTabella3.VistaGriglia.OptionsView.ColumnAutoWidth = False

        ' The list has no BETWEEN label. Code 7 can still arrive through Campi, and
        ' InserisciCampiTabella shows it.
        RepositoryItemComboBox1.Items.Add("")
        RepositoryItemComboBox1.Items.Add(MMain.NT.TR("NOTHINGB"))
        RepositoryItemComboBox1.Items.Add(MMain.NT.TR("EQUAL"))
        RepositoryItemComboBox1.Items.Add(MMain.NT.TR("NOTEQUAL"))
        RepositoryItemComboBox1.Items.Add(MMain.NT.TR("MIN"))
        RepositoryItemComboBox1.Items.Add(MMain.NT.TR("MINEQUAL"))
        RepositoryItemComboBox1.Items.Add(MMain.NT.TR("MAX"))
        RepositoryItemComboBox1.Items.Add(MMain.NT.TR("MAXEQUAL"))
        RepositoryItemComboBox1.Items.Add(MMain.NT.TR("CONTAIN"))
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    Private _VistaDefault As Boolean = False

    Public Property VistaDefault As Boolean
        Get
            Return _VistaDefault
        End Get
        Set(value As Boolean)
            _VistaDefault = value
        End Set
    End Property

    ''' <summary>
    ''' The last snapshot of field settings. Campi only stores into it, and the next CreaVista
    ''' applies it.
    ''' </summary>
    Private _Campi As New JArray

    Private Sub PannelloBottoni_ButtonClick(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs) Handles PannelloBottoni.ButtonClick
        If TypeOf (e.Button) Is WindowsUIButton Then
            ' Keeps the ticks and conditions made in the field grid, which CreaVista rebuilds from _Campi.
            _Campi = Me.Campi
            ' Tags 1 and 2 come from the designer buttons, and any other tag does nothing.
            Select Case CInt(Val(DirectCast(e.Button, DevExpress.XtraEditors.ButtonPanel.BaseButton).Tag))
                Case 1      ' aggiunta di Tabella
                    Dim f2 As New FSceltaSuTabella
                    f2.Text = MMain.NT.TR("SELECTTABLE")
                    f2.Width = 300
                    f2.CTabella1.VisualizzaBottoni = False

                    f2.SelezioneSingola = True

                    Dim CTab As New DataTable


                    Dim dc As New DataColumn
                    dc = New DataColumn
                    dc.ColumnName = "tablename"
                    dc.DataType = System.Type.GetType("System.String")
                    CTab.Columns.Add(dc)

                    dc = New DataColumn
                    dc.ColumnName = "gguid"
                    dc.DataType = System.Type.GetType("System.String")
                    CTab.Columns.Add(dc)

                    dc = New DataColumn
                    dc.ColumnName = "fieldname"
                    dc.DataType = System.Type.GetType("System.String")
                    CTab.Columns.Add(dc)

                    dc = New DataColumn
                    dc.ColumnName = "fieldvalue"
                    dc.DataType = System.Type.GetType("System.String")
                    CTab.Columns.Add(dc)

                    MMain.DB.CreaColonneBase(CTab)
                    MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, f2.CTabella1.VistaGriglia, f2.CTabella1, New CCampo(CDati.TipoCampo.Testo, "tablename", MMain.NT.TR("TABLE"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreDisattivatoCampo), False, Errore, False)

                    Dim CTab2 As New DataTable

                    Dim i As Integer = 1


                    If Albero.Nodes.Count = 0 Then
                        ' [_] makes the underscore literal, because a bare _ in LIKE matches any
                        ' single character.
                        CTab2 = MMain.NT.Sistema.Tabella("SELECT * FROM so_tables WHERE tablename NOT LIKE 'so[_]%' AND eli=0  ORDER BY ind")
                        For Each riga2 As DataRow In CTab2.Rows
                            If MMain.NT.NPER(riga2.Item("displayable")) Then
                                Dim riga As DataRow = CTab.NewRow
                                ' ind goes up twice per row, giving 1, 3, 5 and so on.
                                riga.Item("ind") = i
                                i += 1
                                riga.Item("tablename") = riga2.Item("tablename")
                                riga.Item("gguid") = riga2.Item("gguid")
                                riga.Item("fieldname") = ""
                                riga.Item("fieldvalue") = ""
                                riga.Item("NN") = False
                                riga.Item("CC") = 0
                                CTab.Rows.Add(riga)
                                i += 1
                            End If
                        Next
                    Else
                        Dim NomeTabella As String
                        ' Once the tree has nodes, new tables can only be added under a selected
                        ' node.
                        If IsNothing(NodoAttuale) Then
                            MMain.FM.VisualizzaErrore(MMain.NT.TR("TALLU2"))
                            Exit Sub
                        End If
                        NomeTabella = NodoAttuale.Tag(1)

                        ' This local list dedupes the candidates of this dialog only. It shadows
                        ' the field, which stays untouched.
                        Dim ElencoTabelle As New List(Of String)

                        Dim CT As CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, NomeTabella)

                        If CT.Parametri.ContainsKey("additionals_tables") Then
                            For Each TabAdd As JValue In CT.Parametri.Item("additionals_tables")
                                If Not ElencoTabelle.Contains(TabAdd.ToString) Then
                                    Dim CTX As CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, TabAdd.ToString)
                                    If MMain.NT.NPER(CTX.Visualizzabile) Then
                                        Dim rigax As DataRow = CTab.NewRow
                                        rigax.Item("ind") = i
                                        i += 1
                                        rigax.Item("tablename") = TabAdd.ToString
                                        ' Added tables and row tables link their gguidp column to
                                        ' the parent's gguid.
                                        rigax.Item("fieldname") = "gguidp"
                                        rigax.Item("fieldvalue") = "gguid"
                                        rigax.Item("gguid") = Guid.NewGuid.ToString()
                                        rigax.Item("NN") = False
                                        rigax.Item("CC") = 0
                                        CTab.Rows.Add(rigax)
                                        i += 1
                                        ElencoTabelle.Add(TabAdd.ToString)
                                    End If
                                End If
                            Next
                        End If

                        ' Se c'è la _righe , aggiungiamo la tabella
                        If MMain.NT.Sistema.ListaTabelle.Contains(NomeTabella & MMain.NT.SuffissoRighe) Then
                            If Not ElencoTabelle.Contains(NomeTabella & MMain.NT.SuffissoRighe) Then
                                Dim CTR As CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, NomeTabella & MMain.NT.SuffissoRighe)
                                If MMain.NT.NPER(CTR.Visualizzabile) Then
                                    Dim rigax As DataRow = CTab.NewRow
                                    rigax.Item("ind") = i
                                    i += 1
                                    rigax.Item("tablename") = NomeTabella & MMain.NT.SuffissoRighe
                                    rigax.Item("fieldname") = "gguidp"
                                    rigax.Item("fieldvalue") = "gguid"
                                    rigax.Item("gguid") = Guid.NewGuid.ToString()
                                    rigax.Item("NN") = False
                                    rigax.Item("CC") = 0
                                    CTab.Rows.Add(rigax)
                                    i += 1
                                    ElencoTabelle.Add(NomeTabella & MMain.NT.SuffissoRighe)
                                End If
                            End If
                        End If

                        ' TABELLE NIOS LINK
                        Dim T1 As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_fields WHERE fieldtype=20")
                        ' Each link field is offered in both directions.
                        For Each riga1 As DataRow In T1.Rows
                            Dim param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(riga1.Item("param"))
                            If Not IsNothing(param) AndAlso param.Count > 0 Then
                                Dim Considera As Boolean = False
                                Dim TabellaL As String = ""
                                Dim CampoL As String = ""
                                Dim ValoreCampoL As String = ""
                                ' Here the link field is in the current table. The child is the
                                ' target table, and child gguid must equal the parent's
                                ' gguid_<field>.
                                If riga1.Item("tablename") = NomeTabella Then
                                    Considera = True
                                    TabellaL = param.Item("ntab").ToString
                                    CampoL = "gguid"
                                    ValoreCampoL = "gguid_" & riga1.Item("fieldname")
                                End If
                                ' Here the current table is the target. The child holds the field,
                                ' and child gguid_<field> must equal the parent's gguid. If both
                                ' tests match, this one wins.
                                If param.Item("ntab").ToString = NomeTabella Then
                                    Considera = True
                                    TabellaL = riga1.Item("tablename")
                                    ValoreCampoL = "gguid"
                                    CampoL = "gguid_" & riga1.Item("fieldname")
                                End If
                                If Considera And Not ElencoTabelle.Contains(TabellaL) Then
                                    Dim CTR As CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, param.Item("ntab").ToString)
                                    If MMain.NT.NPER(CTR.Visualizzabile) Then
                                        Dim rigax As DataRow = CTab.NewRow
                                        rigax.Item("ind") = i
                                        i += 1
                                        rigax.Item("tablename") = TabellaL
                                        rigax.Item("fieldname") = CampoL
                                        rigax.Item("fieldvalue") = ValoreCampoL
                                        rigax.Item("gguid") = riga1.Item("gguid")
                                        rigax.Item("NN") = False
                                        rigax.Item("CC") = 0
                                        CTab.Rows.Add(rigax)
                                        i += 1
                                        ElencoTabelle.Add(TabellaL)
                                    End If
                                End If
                            End If

                        Next

                    End If
                    ' No candidates means an error and no dialog.
                    If CTab.Rows.Count = 0 Then
                        MMain.FM.VisualizzaErrore(MMain.NT.TR("TALLU1"))
                        Exit Sub
                    End If
                    f2.CTabella1.TabellaDati = CTab
                    f2.ShowDialog()
                    If f2.ChiusoConX Then Exit Sub

                    Dim NomeTabella1 As String = f2.RigaSelezionata.Item("tablename")

                    If NomeTabella1 = "" Then Exit Sub

                    If Not MMain.NT.Sistema.ListaTabelle.Contains(NomeTabella1) Then
                        MMain.FM.VisualizzaErrore(MMain.NT.TR("TABINSNOEXIST"))
                        Exit Sub
                    End If

                    ' A Nothing NodoAttuale makes the table a root node.
                    Dim NODO As TreeListNode = Albero.AppendNode(New Object() {NomeTabella1}, NodoAttuale)
                    ' The Tag layout is gguid, table name, link field, parent value field, and
                    ' EstraiNodiTabelle reads it by these indexes.
                    NODO.Tag = New Object() {f2.RigaSelezionata.Item("gguid"), NomeTabella1, f2.RigaSelezionata.Item("fieldname"), f2.RigaSelezionata.Item("fieldvalue")}
                    NODO.Expanded = True
                    NODO.ExpandAll()

                    CreaVista()

                Case 2      ' rimozione di Tabella
                    If IsNothing(NodoAttuale) Then
                        MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTNODETODELETE"))
                        Exit Sub
                    End If
                    If IsNothing(NodoAttuale.ParentNode) Then Albero.Nodes.Remove(NodoAttuale) Else NodoAttuale.ParentNode.Nodes.Remove(NodoAttuale)
                    ' The removed node must not stay selected, or the next add would go under it.
                    NodoAttuale = Nothing
                    CreaVista()

            End Select
        End If
    End Sub

    ''' <summary>
    ''' The field settings as JSON, one object per row that is selected or has a condition.
    ''' Conditions are stored as numbers 0 to 8, not as labels, so a saved value does not depend on
    ''' the language.
    ''' </summary>
    Public Property Campi As JArray
        Get
            Dim ElencoJ As New JArray
            ' Commits a cell still being edited, so its value is read here.
            VistaGriglia.CloseEditor()
            VistaGriglia.PostEditor()
            Dim dt As DataTable = Griglia.DataSource
            If Not IsNothing(dt) Then
                For Each riga As DataRow In dt.Rows
                    ' Verifichiamo se risulta Selezionato un campo della tabella o se risulta inserita la condizione per quel campo.
                    If riga.RowState <> DataRowState.Deleted Then
                        If riga.Item("seleziona") = True Or riga.Item("condizione") <> "" Then

                            Dim oObject As New JObject
                            oObject.Add("gguid", CStr(riga.Item("gguid")))
                            oObject.Add("tablename", CStr(riga.Item("tablename")))
                            oObject.Add("fieldname", CStr(riga.Item("fieldname")))
                            oObject.Add("sel", CBool(riga.Item("seleziona")))
                            oObject.Add("cond", CStr(riga.Item("condizione")))
                            oObject.Add("tfield", CInt(riga.Item("tipocampo")))
                            Dim TCond As Integer = 0
                            ' Labels are compared with the current translations. An empty label
                            ' counts as 0.
                            Select Case riga.Item("tipocondizione")
                                Case MMain.NT.TR("NOTHINGB"), ""
                                    TCond = 0
                                Case MMain.NT.TR("EQUAL")
                                    TCond = 1
                                Case MMain.NT.TR("NOTEQUAL")
                                    TCond = 2
                                Case MMain.NT.TR("MIN")
                                    TCond = 3
                                Case MMain.NT.TR("MINEQUAL")
                                    TCond = 4
                                Case MMain.NT.TR("MAX")
                                    TCond = 5
                                Case MMain.NT.TR("MAXEQUAL")
                                    TCond = 6
                                Case MMain.NT.TR("BETWEEN")
                                    TCond = 7
                                Case MMain.NT.TR("CONTAIN")
                                    TCond = 8
                            End Select
                            oObject.Add("tcond", TCond)

                            ElencoJ.Add(oObject)
                        End If
                    End If
                Next
            End If
            Return ElencoJ
        End Get
        Set(value As JArray)
            _Campi = value
        End Set
    End Property

    ''' <summary>
    ''' Writes a node and its subtree as {gguid, tname, fname, fvalue, snodes}.
    ''' </summary>
    Private Sub EstraiNodiTabelle(nodo As TreeListNode, ByRef Elenco As JArray)
        Dim NuovoNodo As New JObject
        NuovoNodo.Add("gguid", nodo.Tag(0).ToString)
        NuovoNodo.Add("tname", nodo.Tag(1).ToString)
        NuovoNodo.Add("fname", nodo.Tag(2).ToString)
        NuovoNodo.Add("fvalue", nodo.Tag(3).ToString)
        Dim nodiforma As New JArray
        For Each NODO1 As TreeListNode In nodo.Nodes
            EstraiNodiTabelle(NODO1, nodiforma)
        Next
        NuovoNodo.Add("snodes", nodiforma)

        Elenco.Add(NuovoNodo)
    End Sub

    Private Sub CreaNodiTabelle(nodoradice As TreeListNode, ByRef OggettoNodo As JObject)
        Dim NuovoNODO As TreeListNode = Albero.AppendNode(New Object() {OggettoNodo.Item("tname").ToString}, nodoradice)
        NuovoNODO.Tag = New Object() {OggettoNodo.Item("gguid").ToString, OggettoNodo.Item("tname").ToString, OggettoNodo.Item("fname").ToString, OggettoNodo.Item("fvalue").ToString}
        NuovoNODO.Expanded = True
        For Each oOBJECT As JObject In OggettoNodo.Item("snodes")
            CreaNodiTabelle(NuovoNODO, oOBJECT)
        Next
        NuovoNODO.ExpandAll()

    End Sub

    ''' <summary>
    ''' The tree as nested JSON. The setter adds nodes to whatever the tree already holds.
    ''' </summary>
    Public Property Tabelle As JArray
        Get
            Dim ElencoT As New JArray
            For Each NODO As TreeListNode In Albero.Nodes
                EstraiNodiTabelle(NODO, ElencoT)
            Next

            Return ElencoT
        End Get
        Set(value As JArray)
            Dim nodo As TreeListNode = Nothing

            For Each oOBJECT As JObject In value
                CreaNodiTabelle(nodo, oOBJECT)
            Next

            ' CreaVista reads _Campi, so assign Campi before Tabelle for saved selections to show.
            CreaVista()
        End Set
    End Property

    Private Sub AlberoN_NodeCellStyle(sender As Object, e As DevExpress.XtraTreeList.GetCustomNodeCellStyleEventArgs) Handles Albero.NodeCellStyle
        ' The tree's own focus look is turned off in the designer, so the selected node is drawn
        ' here.
        If e.Node.Equals(NodoAttuale) Then
            e.Appearance.BackColor = MMain.NT.ColoreFocusSfondoRiga
            e.Appearance.Font = FontNodoAttuale
        End If
    End Sub

    Private Sub AlberoN_MouseLeave(sender As Object, e As EventArgs) Handles Albero.MouseLeave
        Albero.Cursor = Cursors.Default
    End Sub


    Private Sub AlberoN_MouseMove(sender As Object, e As MouseEventArgs) Handles Albero.MouseMove

        If Not TreeListColumn1.OptionsColumn.ReadOnly Then
            If Not IsNothing(Albero.CalcHitInfo(New Point(e.X, e.Y)).Node) Then
                Albero.Cursor = Cursors.Hand
            Else
                Albero.Cursor = Cursors.Default
            End If
        End If
    End Sub

    Private Sub Albero_Click(sender As Object, e As EventArgs) Handles Albero.Click
        NodoAttuale = Albero.FocusedNode
        ' Repaints so the highlight moves to the clicked node.
        Albero.Refresh()
    End Sub

    Private Sub VistaGriglia_RowCellStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles VistaGriglia.RowCellStyle
        Try
            If VistaGriglia.IsFilterRow(e.RowHandle) Then
                e.Appearance.BackColor = MMain.NT.ColoreFiltro
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the detail box for the clicked row. The row carries the trace of its source records.
    ''' </summary>
    Private Sub CTabella3_DoppioClickRiga(Sender As CTabella, Riga As DataRow) Handles CTabella3.DoppioClickRiga
        Dim bx As New FBoxVista
        bx.VistaPadre = Me
        bx.Riga = Riga
        bx.ShowDialog()

    End Sub

    Private Sub CTabella3_StileRiga(Tabella As CTabella, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles CTabella3.StileRiga

    End Sub

End Class
