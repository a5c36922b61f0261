' Turns stored field values into strings according to the field type, fills a DataRow with
' per-type blank values, makes short random codes, and writes field definitions to the so_fields
' table. The CCampo overload of SalvaCampo treats an empty GGUID as a new field. It creates the
' physical column, inserts an so_fields row and fills defaults, then runs the same kind of UPDATE
' as the CCampoControllo overload, refreshes open tabs that show the table, and reloads the base
' tables. Every public routine that takes a ByRef CErrore resets it first and sets a distinct
' error code when an exception is caught.
Imports NCalc
Imports System.Globalization
Imports DevExpress.XtraRichEdit
Imports TXTextControl
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraEditors
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraCharts.Native
Imports DevExpress.XtraTab
Imports MoonSharp.Interpreter

Partial Class CDati
    ''' <summary>
    ''' Convenience overload that takes the type, parameters and style from the field itself.
    ''' </summary>
    Public Function ConvertiValoreCampoInStringa(ByVal Sistema As CSistema, ByVal Campo As CDati.CCampoControllo, ByVal ValoreCampo As Object, Optional ByVal FormattaValore As Boolean = True) As String
        Return ConvertiValoreCampoInStringa(Sistema, Campo.TipoCampo, Campo.Parametri, Campo.Stile, ValoreCampo, FormattaValore)
    End Function
    Public Function ConvertiValoreCampoInStringa(ByVal Sistema As CSistema, ByVal Tipo As CDati.TipoCampo, ByVal Parametri As Dictionary(Of String, Object), ByVal Stile As Dictionary(Of String, Object), ByVal ValoreCampo As Object, Optional ByVal FormattaValore As Boolean = True) As String
        ' The return value starts as an empty string, so any type that falls into Case Else
        ' returns "".
        ConvertiValoreCampoInStringa = ""

        Select Case Tipo
            Case CDati.TipoCampo.Pulsante
                Return CStr(ValoreCampo)
            ' Text-like types are returned through CStr unchanged, and FormattaValore is ignored
            ' for them.
            Case CDati.TipoCampo.Testo, CDati.TipoCampo.Nota, CDati.TipoCampo.Immagine, CDati.TipoCampo.Separatore, CDati.TipoCampo.Elenco, CDati.TipoCampo.Email
                Return CStr(ValoreCampo)
            Case CDati.TipoCampo.ContatoreGlobale
                Return CStr(ValoreCampo)
            Case CDati.TipoCampo.SottoTabella
                Return CStr(ValoreCampo)
            Case CDati.TipoCampo.StatoDocumento
                Return CStr(ValoreCampo)

            Case CDati.TipoCampo.Albero
                Return CStr(ValoreCampo)
            Case CDati.TipoCampo.PosizioneGeografica
                Return CStr(ValoreCampo)
            Case CDati.TipoCampo.Link
                Return CStr(ValoreCampo)
            Case CDati.TipoCampo.Telefono
                Return CStr(ValoreCampo)
            Case CDati.TipoCampo.ElencoStati
                Return CStr(ValoreCampo)
            Case CDati.TipoCampo.File
                Return CStr(ValoreCampo)
            Case CDati.TipoCampo.RipartitoreValore
                Return CStr(ValoreCampo)
            Case CDati.TipoCampo.Firma
                Return CStr(ValoreCampo)
            Case CDati.TipoCampo.ElencoCheck
                Return CStr(ValoreCampo)
            Case CDati.TipoCampo.ElencoUtenti
                Return CStr(ValoreCampo)
            Case CDati.TipoCampo.Html
                Return CStr(ValoreCampo)

            Case CDati.TipoCampo.Percentuale
                ' The "ND" parameter holds the number of decimals, and the "n" format adds group
                ' separators in the current culture, so ND=3 turns 1234.5 into "1,234.500" under
                ' an English culture; CSng limits precision to about seven significant digits.
                Dim ND As String = "n2"
                If Parametri.ContainsKey("ND") = True Then ND = "n" & Parametri("ND").ToString
                If FormattaValore = True Then
                    Return CSng(ValoreCampo).ToString(ND)
                Else
                    ' Mid(ND, 2) drops the format letter to leave the digit count. Commas become
                    ' dots before Val because Val only reads a dot as the decimal separator, and
                    ' the rounded number's ToString is converted back to dots, so "3,14159" with
                    ' ND=2 gives "3.14" in any culture.
                    Dim NumCifre As Integer = Int(Mid(ND, 2))
                    Return Replace(Math.Round(Val(Replace(CStr(ValoreCampo), ",", ".")), NumCifre).ToString(), ",", ".")
                End If

            Case CDati.TipoCampo.Valuta
                ' Currency defaults to two decimals in the it-IT culture, so 1234.5 formats as
                ' "1.234,50 €"; the "CU1" parameter can replace the culture name.
                Dim ND As String = "c2"
                Dim CU As String = "it-IT"
                If Parametri.ContainsKey("ND") = True Then ND = "c" & Parametri("ND").ToString
                If Parametri.ContainsKey("CU1") = True Then CU = Parametri("CU1")
                If FormattaValore = True Then
                    Return CDbl(ValoreCampo).ToString(ND, New CultureInfo(CU))
                Else
                    ' The unformatted currency path matches the percentage one: there is no symbol
                    ' or grouping, and the decimal separator is a dot.
                    Dim NumCifre As Integer = Int(Mid(ND, 2))
                    Return Replace(Math.Round(Val(Replace(CStr(ValoreCampo), ",", ".")), NumCifre).ToString(), ",", ".")
                End If

            Case CDati.TipoCampo.NumeroVirgola
                Dim ND As String = "n2"
                If Parametri.ContainsKey("ND") = True Then ND = "n" & Parametri("ND").ToString
                If FormattaValore = True Then
                    Return CSng(ValoreCampo).ToString(ND)
                Else
                    Dim NumCifre As Integer = Int(Mid(ND, 2))
                    Return Replace(Math.Round(Val(Replace(CStr(ValoreCampo), ",", ".")), NumCifre).ToString(), ",", ".")
                End If

            ' Colours and integers are printed as they are when formatted; otherwise any comma in
            ' their text becomes a dot.
            Case CDati.TipoCampo.Colore, CDati.TipoCampo.NumeroIntero, CDati.TipoCampo.NumeroInteroBIG
                If FormattaValore = True Then
                    Return ValoreCampo.ToString
                Else
                    Return Replace(ValoreCampo.ToString, ",", ".")
                End If

            Case CDati.TipoCampo.Check
                ' VB stores True as -1, so True, 1 and -1 all map to "1", and any other value maps
                ' to "0"; Or evaluates all three late-bound comparisons.
                If ValoreCampo = True Or ValoreCampo = 1 Or ValoreCampo = -1 Then Return "1" Else Return "0"

            Case CDati.TipoCampo.Data
                ' DBNull is handled first because CDate cannot convert it.
                If IsDBNull(ValoreCampo) = True Then Return ""
                Dim Data As Date = CDate(ValoreCampo)
                ' A Date equal to Nothing is DateTime.MinValue, and it is replaced with the
                ' current time rather than printed as year 1.
                If Data = Nothing Then Data = Now()
                Dim vano As String = Format(Year(Data), "0000")
                Dim vmese As String = Format(Month(Data), "00")
                Dim vgiorno As String = Format(CDate(Data), "dd")
                Dim vore As String = Format(Hour(Data), "00")
                Dim vminuti As String = Format(Minute(Data), "00")
                Dim vsecondi As String = Format(Second(Data), "00")

                ' The "dtype" style key chooses between date only, time only or date and time. The
                ' invariant culture keeps "/" and ":" as literal separators whatever the machine
                ' locale, with 24-hour time and zero-padded day and month.
                If Stile.ContainsKey("dtype") Then
                    Select Case CStr(Stile("dtype"))
                        Case "data", "date"
                            Return Data.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
                        Case "ora", "time"
                            Return Data.ToString("HH:mm:ss", CultureInfo.InvariantCulture)
                        Case "dataora"
                            Return Data.ToString("dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture)
                        ' An unknown dtype value falls back to the full date-time format, the same
                        ' as a missing key.
                        Case Else
                            Return Data.ToString("dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture)
                    End Select
                Else
                    Return Data.ToString("dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture)
                End If

            Case Else


        End Select
    End Function
    ''' <summary>
    ''' Sets every column of the row to a blank value for its type. Numeric columns receive an
    ''' Integer 0, which the DataRow converts to the column type. The first column of any other
    ''' type, such as DateTime, stops the loop with a message and returns False, and columns already
    ''' set keep their new values.
    ''' </summary>
    Public Function RigaConValoriDefault(ByVal NomeTabella As String, ByRef Riga As DataRow, ByVal Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            For Each col As DataColumn In Riga.Table.Columns

                Select Case col.DataType.ToString
                    Case "System.String"
                        Riga(col.ColumnName) = ""
                    Case "System.Double", "System.Int32", "System.Single"
                        Riga(col.ColumnName) = CInt(0)
                    Case "System.Boolean"
                        Riga(col.ColumnName) = False

                    Case Else
                        errore.MessaggioErrore = "Tipo di dati " & col.DataType.ToString & " non gestito! (RigaConValoriDefault)"
                        Return False
                End Select
            Next

            ' Runs after the loop, so an "NN" column ends up True even though the Boolean branch
            ' first set it to False.
            If Riga.Table.Columns.Contains("NN") = True Then Riga("NN") = True

        Catch ex As Exception
            errore.CodiceErrore = "E041"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    Public Function GGUIDCORTO() As String
        ' Returns the first six characters of a new GUID with the dashes removed, which gives six
        ' lowercase hexadecimal digits.
        Return Mid(Replace(System.Guid.NewGuid().ToString(), "-", ""), 1, 6)
    End Function

    ''' <summary>
    ''' Updates an existing so_fields row identified by Campo.GGUID and never inserts one. Compared
    ''' with the CCampo overload, it leaves out the eliminable, eli, arc, ofsystem, expression and
    ''' fieldlabel2 columns.
    ''' </summary>
    Public Function SalvaCampo(ByVal Campo As CDati.CCampoControllo, ByVal Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dim SQL As String = ""
            ' Text from users or names is escaped by doubling single quotes; the other values are
            ' concatenated directly or passed through the MMain.NT helpers.
            SQL = "UPDATE so_fields SET " & _
                  "tid=" & MMain.NT.NTID() & "," & _
                  "ut='" & Replace(Sistema.NomeUtente, "'", "''") & "'," & _
                  "editable=" & Campo.Editabile & "," & _
                  "displayable='" & Campo.Visualizzabile & "'," & _
                  "obligatory=" & MMain.NT.CONVBO(Campo.Obbligatorio) & "," & _
                  "viewcolumn=" & MMain.NT.CONVBO(Campo.VisualizzaColonna) & "," & _
                  "ind=" & Campo.Indice.ToString & "," & _
                  "columnindex=" & Campo.IndiceColonna.ToString & "," & _
                  "fieldtype=" & CInt(Campo.TipoCampo) & "," & _
                  "columnwidth=" & MMain.NT.CONVI(Campo.LarghezzaColonna) & "," & _
                  "panel='" & MMain.NT.CONVAP(Campo.Pannello) & "'," & _
                  "panelindex=" & Campo.IndicePannello.ToString & "," & _
                  "tablename='" & Replace(Campo.NomeTabella, "'", "''") & "'," & _
                  "fieldname='" & Replace(Campo.NomeCampo, "'", "''") & "',"

            ' The width is copied into the style dictionary under "L" so it is saved inside the
            ' style JSON; this changes the caller's dictionary.
            Campo.Stile("L") = Campo.Larghezza
            ' Style and parameters are stored as Newtonsoft JSON text with their quotes doubled
            ' for the SQL literal.
            SQL += "style='" & Replace(Newtonsoft.Json.JsonConvert.SerializeObject(Campo.Stile), "'", "''") & "',"
            SQL += "[param]='" & Replace(Newtonsoft.Json.JsonConvert.SerializeObject(Campo.Parametri), "'", "''") & "',"

            SQL += "fieldlabel='" & MMain.NT.CONVAP(Campo.EtichettaCampo) & "'"
            SQL += " WHERE gguid='" & Replace(Campo.GGUID, "'", "''") & "'"
            ' When EseguiSQL fails, errore has already been filled by it and the method just
            ' returns False.
            If Sistema.EseguiSQL(SQL, errore, "134") = False Then Return False
            ' Sync registration runs only after a successful update, with the key "*table|field",
            ' and its result is not checked.
            MMain.DB.SalvainSyncBOX(Sistema, "so_fields", "*" & Campo.NomeTabella & "|" & Campo.NomeCampo, 0)

        Catch ex As Exception
            errore.CodiceErrore = "E042"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' NoErroreSuEsiste (default True) makes an existing column without a GGUID count as success
    ''' without updating it. NoAggiornaModuli skips the tab refresh, and BloccaSinc is passed to
    ''' each EseguiSQL call.
    ''' </summary>
    Public Function SalvaCampo(ByVal Campo As CDati.CCampo, ByVal Sistema As CSistema, ByRef errore As CPocketSell.CErrore, Optional ByVal NoErroreSuEsiste As Boolean = True, Optional ByVal NoAggiornaModuli As Boolean = False, Optional ByVal BloccaSinc As Boolean = False) As Boolean
        errore.Reset()
        Try
            ' A name, a table and a real type are required before anything touches the database.
            If Campo.NomeCampo = "" Or Campo.NomeTabella = "" Or Campo.TipoCampo = CDati.TipoCampo.Nessuno Then errore.CodiceErrore = "E043" : errore.MessaggioErrore = MMain.NT.TR("WRONGFIELD") : Return False

            ' Names are lowercased before the existence check and before saving, so they are
            ' stored in lower case.
            Campo.NomeCampo = LCase(Campo.NomeCampo)
            Campo.NomeTabella = LCase(Campo.NomeTabella)
            Dim Nuovo As Boolean = False
            If Campo.GGUID = "" Then
                Nuovo = True
                'Verifica se esiste già
                If EsisteCampo(Campo.NomeTabella, Campo.NomeCampo, Sistema) = False Then
                    ' The physical column is created first, and only when that succeeds does the
                    ' field get a new GUID and an so_fields row.
                    If CreaCampoInTabella(Campo.TipoCampo, Campo.NomeTabella, Campo.NomeCampo, Sistema, errore) = True Then
                        'ok
                        Campo.GGUID = System.Guid.NewGuid.ToString
                        ' The insert stores only the GUID, and the UPDATE further down fills every
                        ' other column of that row.
                        If Sistema.EseguiSQL("INSERT INTO so_fields (GGUID) VALUES ('" & Campo.GGUID & "')", errore, "133", BloccaSinc) = False Then Return False
                        ' Adds up the bitwiseindex of every category with a non-empty name, so
                        ' categories with indexes 1, 2 and 4 give 7. That mask becomes the delete,
                        ' view and edit permission, and it falls back to 1 when no category
                        ' qualifies.
                        Dim Eliminabile As Double = 0
                        Dim tCategorie As DataTable = Sistema.Tabella("SELECT * FROM so_categories")
                        For Each riga As DataRow In tCategorie.Rows
                            If riga("categoryname") <> "" Then
                                Eliminabile += riga("bitwiseindex")
                            End If
                        Next
                        If Eliminabile = 0 Then Eliminabile = 1
                        Campo.Eliminabile = Eliminabile
                        Campo.Visualizzabile = Eliminabile
                        Campo.Editabile = Eliminabile

                        ' New fields get their list position and column position from these
                        ' lookups, and a width of 200 when none was given.
                        Campo.Indice = RecuperaIND("so_fields", Sistema)
                        Campo.IndiceColonna = RecuperaINDColonna(Campo.NomeTabella, Sistema)
                        If Campo.LarghezzaColonna = 0 Then Campo.LarghezzaColonna = 200

                        Select Case Campo.TipoCampo
                            Case CDati.TipoCampo.Data
                                ' A new date field defaults to "dataora", which
                                ' ConvertiValoreCampoInStringa renders as full date and time.
                                If Campo.Stile.ContainsKey("dtype") = False Then Campo.Stile.Add("dtype", "dataora")
                            Case CDati.TipoCampo.SottoTabella
                                ' A new sub-table field gets empty defaults for every parameter
                                ' key, plus a "subtab" list holding one entry with the same shape.
                                If Campo.Parametri.ContainsKey("ntab") = False Then Campo.Parametri.Add("ntab", "")
                                If Campo.Parametri.ContainsKey("ABBI") = False Then Campo.Parametri.Add("ABBI", New List(Of Dictionary(Of String, String)))
                                If Campo.Parametri.ContainsKey("cond") = False Then Campo.Parametri.Add("cond", "")
                                If Campo.Parametri.ContainsKey("txt") = False Then Campo.Parametri.Add("txt", 1)
                                If Campo.Parametri.ContainsKey("subtab") = False Then
                                    Dim subtab As New Dictionary(Of String, Object)
                                    subtab.Add("ABBI", New List(Of Dictionary(Of String, String)))
                                    subtab.Add("ntab", "")
                                    subtab.Add("cond", "")
                                    Dim ELSUB As New List(Of Object)
                                    ELSUB.Add(subtab)
                                    Campo.Parametri.Add("subtab", ELSUB)
                                End If

                        End Select

                    Else
                        ' CreaCampoInTabella has already filled errore.
                        Return False
                    End If
                Else
                    ' The column already exists but the field has no GGUID, so this is either an
                    ' error or a silent success, depending on NoErroreSuEsiste.
                    If NoErroreSuEsiste = False Then errore.CodiceErrore = "E044" : errore.MessaggioErrore = MMain.NT.TR("FIELDALREADYEXIST") : Return False
                    Return True
                End If

            End If

            ' This runs for both new and existing fields and rewrites every stored attribute from
            ' the object.
            Dim SQL As String = ""
            SQL = "UPDATE so_fields SET " & _
                  "tid=" & MMain.NT.NTID() & "," & _
                  "eli=" & Campo.Eli.ToString & "," & _
                  "arc=" & Campo.Arc.ToString & "," & _
                  "ut='" & Replace(Sistema.NomeUtente, "'", "''") & "'," & _
                  "eliminable=" & Campo.Eliminabile & "," & _
                  "editable=" & Campo.Editabile & "," & _
                  "displayable='" & Campo.Visualizzabile & "'," & _
                  "obligatory=" & MMain.NT.CONVBO(Campo.Obbligatorio) & "," & _
                  "viewcolumn=" & MMain.NT.CONVBO(Campo.VisualizzaColonna) & "," & _
                  "ind=" & Campo.Indice.ToString & "," & _
                  "columnindex=" & Campo.IndiceColonna.ToString & "," & _
                  "fieldtype=" & CInt(Campo.TipoCampo) & "," & _
                  "columnwidth=" & MMain.NT.CONVI(Campo.LarghezzaColonna) & "," & _
                  "ofsystem=" & MMain.NT.CONVBO(Campo.diBase) & "," & _
                  "panel='" & MMain.NT.CONVAP(Campo.Pannello) & "'," & _
                  "panelindex=" & Campo.IndicePannello.ToString & "," & _
                  "tablename='" & Replace(Campo.NomeTabella, "'", "''") & "'," & _
                  "fieldname='" & Replace(Campo.NomeCampo, "'", "''") & "',"

            Campo.Stile("L") = Campo.Larghezza
            SQL += "style='" & Replace(Newtonsoft.Json.JsonConvert.SerializeObject(Campo.Stile), "'", "''") & "',"
            SQL += "[param]='" & Replace(Newtonsoft.Json.JsonConvert.SerializeObject(Campo.Parametri), "'", "''") & "',"
            ' The expression is stored as JSON in the same way as style and parameters.
            SQL += "expression='" & Replace(Newtonsoft.Json.JsonConvert.SerializeObject(Campo.Espressione), "'", "''") & "',"

            SQL += "fieldlabel='" & MMain.NT.CONVAP(Campo.EtichettaCampo) & "',"
            SQL += "fieldlabel2='" & MMain.NT.CONVAP(Campo.EtichettaCampo2) & "'"
            SQL += " WHERE gguid='" & Replace(Campo.GGUID, "'", "''") & "'"
            If Sistema.EseguiSQL(SQL, errore, "136", BloccaSinc) = False Then Return False

            If NoAggiornaModuli = False Then

                ' Only newly created fields trigger the refresh, and only when the main form
                ' exists and the field is neither a separator nor a button.
                If Nuovo = True And IsNothing(MMain.FM) = False And Campo.TipoCampo <> CDati.TipoCampo.Separatore And Campo.TipoCampo <> CDati.TipoCampo.Pulsante Then
                    Dim Tab As XtraTabPage
                    For Each Tab In MMain.FM.ContenitoreTAB.TabPages
                        If Tab.Controls.Count > 0 Then
                            ' Only the first control of each tab page is examined as the hosted
                            ' page.
                            If TypeOf Tab.Controls(0) Is IPagina Then
                                Dim Modulo As IPagina = Tab.Controls(0)
                                If TypeOf Modulo Is CVista Then
                                    Dim MVista As CVista = Modulo
                                    ' A view is refreshed only if its table list contains this
                                    ' table.
                                    If MVista.ElencoTabelle.Contains(Campo.NomeTabella) Then MVista.Aggiorna(Campo.NomeTabella)
                                End If
                                If TypeOf Modulo Is CAnagrafica Then
                                    Dim MAna As CAnagrafica = Modulo
                                    If MAna.VoceMenu.Modulo.NomeTabella = Campo.NomeTabella Then
                                        ' The table descriptor is rebuilt so the new column is
                                        ' included, and then the page is reinitialized; assigning
                                        ' Editabile to itself runs its setter again after
                                        ' Inizializza.
                                        MAna.VoceMenu.Modulo.TabellaDB = MMain.DB.CreaCTabellaDB(Sistema, Campo.NomeTabella)
                                        MAna.Inizializza()
                                        MAna.Editabile = MAna.Editabile
                                    End If
                                End If

                            End If
                        End If
                    Next
                End If
            End If

            ' Base tables are reloaded even when NoAggiornaModuli is True, and any error from this
            ' reload does not change the True result.
            CaricaTabelleBase(Sistema, errore)
            Return True

        Catch ex As Exception
            ' An exception anywhere in the method, including the tab refresh, returns False with
            ' code E045.
            errore.CodiceErrore = "E045"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
    End Function

End Class
