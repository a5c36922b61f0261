' Prepares database values for records and for SQL text. ControllaNull and ControllaNullSYNC
' replace DBNull with a default chosen by the column's type. CampiBase builds the fixed set of
' system fields that a record starts with, seeded with the current user from CSistema.
' RecuperaINDColonna and RecuperaIND query through Sistema.Tabella for the next free column index
' or row index. PreparaCampoDaSincronizzatore turns a value into a SQL literal according to its
' field type. The methods keep no state between calls and can be called in any order.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns

Partial Friend Class CDati

    ''' <summary>
    ''' Same mapping as ControllaNull, case for case: DBNull becomes "" for String and DateTime
    ''' columns and 0 for Double, Int32 and Single columns, and any other value is returned
    ''' unchanged.
    ''' </summary>
    Public Function ControllaNullSYNC(ByVal Colonna As DataColumn, ByVal ValoreCampo As Object) As Object

        ' The match is on the full type name, so types such as Int64, Decimal or Guid are not
        ' listed and fall to Case Else.
        Select Case Colonna.DataType.ToString

            Case "System.String"
                'campo contenitore testo
                '-------------------------------------------------------------------------
                If IsDBNull(ValoreCampo) = True Then
                    Return ""
                Else
                    Return ValoreCampo
                End If

            Case "System.Double", "System.Int32", "System.Single"
                'campo contenitore numero
                '-------------------------------------------------------------------------
                If IsDBNull(ValoreCampo) = True Then
                    Return 0
                Else
                    Return ValoreCampo
                End If

            Case "System.Boolean"
                'campo contenitore vero falso
                '-------------------------------------------------------------------------
                Return ValoreCampo

            ' A DBNull date becomes an empty String, not a DateTime, so callers of a DateTime
            ' column can receive either type.
            Case "System.DateTime"
                'campo contenitore data
                '-------------------------------------------------------------------------
                If IsDBNull(ValoreCampo) = True Then
                    Return ""
                Else
                    Return ValoreCampo
                End If
            ' Unlisted types show an error box through NT.CBOX and still return the value
            ' untouched, so processing continues after the message.
            Case Else
                NT.CBOX("Tipo di dato " & Colonna.DataType.ToString & " non gestito! (ControllaNull)", FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
                Return ValoreCampo

        End Select

    End Function
    ''' <summary>
    ''' Example: an Int32 column holding DBNull gives 0, a String column holding DBNull gives "",
    ''' and a Boolean column returns DBNull as it is because that branch does no check.
    ''' </summary>
    Public Function ControllaNull(ByVal Colonna As DataColumn, ByVal ValoreCampo As Object) As Object

        Select Case Colonna.DataType.ToString

            Case "System.String"
                'campo contenitore testo
                '-------------------------------------------------------------------------
                If IsDBNull(ValoreCampo) = True Then
                    Return ""
                Else
                    Return ValoreCampo
                End If

            Case "System.Double", "System.Int32", "System.Single"
                'campo contenitore numero
                '-------------------------------------------------------------------------
                If IsDBNull(ValoreCampo) = True Then
                    Return 0
                Else
                    Return ValoreCampo
                End If

            Case "System.Boolean"
                'campo contenitore vero falso
                '-------------------------------------------------------------------------
                Return ValoreCampo

            Case "System.DateTime"
                'campo contenitore data
                '-------------------------------------------------------------------------
                If IsDBNull(ValoreCampo) = True Then
                    Return ""
                Else
                    Return ValoreCampo
                End If
            Case Else
                NT.CBOX("Tipo di dato " & Colonna.DataType.ToString & " non gestito! (ControllaNull)", FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
                Return ValoreCampo

        End Select

    End Function
    ''' <summary>
    ''' Returns a new dictionary on each call, keyed by field name and holding fourteen common
    ''' fields. Each one is flagged Speciale, has Indice 0 and is tied to TabellaDB.NomeTabella.
    ''' Dictionary.Add throws ArgumentException on a repeated key, so each added field needs a name
    ''' that is not already in the list.
    ''' </summary>
    Public Function CampiBase(TabellaDB As CTabellaDB, Sistema As CSistema) As Dictionary(Of String, CCampoControllo)

        Dim ListaCampi As New Dictionary(Of String, CCampoControllo)
        Dim CampoComune As CCampoControllo

        'CAMPI COMUNI -------------------------------------------------------------------------------------------------

        CampoComune = New CCampoControllo
        CampoComune.Indice = 0
        CampoComune.Speciale = True
        CampoComune.NomeCampo = "gguid"
        CampoComune.NomeTabella = TabellaDB.NomeTabella
        CampoComune.TipoCampo = TipoCampo.Testo
        CampoComune.ValoreCampo = ""
        ' ValoreCampoOLD starts equal to ValoreCampo, so a freshly built set has old and current
        ' values matching.
        CampoComune.ValoreCampoOLD = CampoComune.ValoreCampo
        ListaCampi.Add(CampoComune.NomeCampo, CampoComune)

        CampoComune = New CCampoControllo
        CampoComune.Indice = 0
        CampoComune.Speciale = True
        CampoComune.NomeCampo = "tid"
        CampoComune.NomeTabella = TabellaDB.NomeTabella
        CampoComune.TipoCampo = TipoCampo.NumeroVirgola
        CampoComune.ValoreCampo = 0
        CampoComune.ValoreCampoOLD = CampoComune.ValoreCampo
        ListaCampi.Add(CampoComune.NomeCampo, CampoComune)

        CampoComune = New CCampoControllo
        CampoComune.Indice = 0
        CampoComune.Speciale = True
        CampoComune.NomeCampo = "eli"
        CampoComune.NomeTabella = TabellaDB.NomeTabella
        CampoComune.TipoCampo = TipoCampo.NumeroIntero
        CampoComune.ValoreCampo = 0
        CampoComune.ValoreCampoOLD = CampoComune.ValoreCampo
        ListaCampi.Add(CampoComune.NomeCampo, CampoComune)

        CampoComune = New CCampoControllo
        CampoComune.Indice = 0
        CampoComune.Speciale = True
        CampoComune.NomeCampo = "uta"
        CampoComune.NomeTabella = TabellaDB.NomeTabella
        CampoComune.TipoCampo = TipoCampo.Testo
        ' uta and ut are the only fields seeded from outside data: the user id, converted to text,
        ' and the user name from Sistema. The other fields start as "" or 0.
        CampoComune.ValoreCampo = Sistema.IDUtente.ToString
        CampoComune.ValoreCampoOLD = CampoComune.ValoreCampo
        ListaCampi.Add(CampoComune.NomeCampo, CampoComune)

        CampoComune = New CCampoControllo
        CampoComune.Indice = 0
        CampoComune.Speciale = True
        CampoComune.NomeCampo = "ut"
        CampoComune.NomeTabella = TabellaDB.NomeTabella
        CampoComune.TipoCampo = TipoCampo.Testo
        CampoComune.ValoreCampo = Sistema.NomeUtente
        CampoComune.ValoreCampoOLD = CampoComune.ValoreCampo
        ListaCampi.Add(CampoComune.NomeCampo, CampoComune)

        CampoComune = New CCampoControllo
        CampoComune.Indice = 0
        CampoComune.Speciale = True
        CampoComune.NomeCampo = "exp"
        CampoComune.NomeTabella = TabellaDB.NomeTabella
        CampoComune.TipoCampo = TipoCampo.Testo
        CampoComune.ValoreCampo = ""
        CampoComune.ValoreCampoOLD = CampoComune.ValoreCampo
        ListaCampi.Add(CampoComune.NomeCampo, CampoComune)

        CampoComune = New CCampoControllo
        CampoComune.Indice = 0
        CampoComune.Speciale = True
        CampoComune.NomeCampo = "gguidp"
        CampoComune.NomeTabella = TabellaDB.NomeTabella
        CampoComune.TipoCampo = TipoCampo.Testo
        CampoComune.ValoreCampo = ""
        CampoComune.ValoreCampoOLD = CampoComune.ValoreCampo
        ListaCampi.Add(CampoComune.NomeCampo, CampoComune)

        CampoComune = New CCampoControllo
        CampoComune.Indice = 0
        CampoComune.Speciale = True
        CampoComune.NomeCampo = "ind"
        CampoComune.NomeTabella = TabellaDB.NomeTabella
        CampoComune.TipoCampo = TipoCampo.NumeroIntero
        CampoComune.ValoreCampo = 0
        CampoComune.ValoreCampoOLD = CampoComune.ValoreCampo
        ListaCampi.Add(CampoComune.NomeCampo, CampoComune)

        CampoComune = New CCampoControllo
        CampoComune.Indice = 0
        CampoComune.Speciale = True
        CampoComune.NomeCampo = "arc"
        CampoComune.NomeTabella = TabellaDB.NomeTabella
        CampoComune.TipoCampo = TipoCampo.NumeroIntero
        CampoComune.ValoreCampo = 0
        CampoComune.ValoreCampoOLD = CampoComune.ValoreCampo
        ListaCampi.Add(CampoComune.NomeCampo, CampoComune)

        CampoComune = New CCampoControllo
        CampoComune.Indice = 0
        CampoComune.Speciale = True
        CampoComune.NomeCampo = "tap"
        CampoComune.NomeTabella = TabellaDB.NomeTabella
        CampoComune.TipoCampo = TipoCampo.Testo
        CampoComune.ValoreCampo = ""
        CampoComune.ValoreCampoOLD = CampoComune.ValoreCampo
        ListaCampi.Add(CampoComune.NomeCampo, CampoComune)

        CampoComune = New CCampoControllo
        CampoComune.Indice = 0
        CampoComune.Speciale = True
        CampoComune.NomeCampo = "dsp"
        CampoComune.NomeTabella = TabellaDB.NomeTabella
        CampoComune.TipoCampo = TipoCampo.Testo
        CampoComune.ValoreCampo = ""
        CampoComune.ValoreCampoOLD = CampoComune.ValoreCampo
        ListaCampi.Add(CampoComune.NomeCampo, CampoComune)

        CampoComune = New CCampoControllo
        CampoComune.Indice = 0
        CampoComune.Speciale = True
        CampoComune.NomeCampo = "dsc"
        CampoComune.NomeTabella = TabellaDB.NomeTabella
        CampoComune.TipoCampo = TipoCampo.Testo
        CampoComune.ValoreCampo = ""
        CampoComune.ValoreCampoOLD = CampoComune.ValoreCampo
        ListaCampi.Add(CampoComune.NomeCampo, CampoComune)

        CampoComune = New CCampoControllo
        CampoComune.Indice = 0
        CampoComune.Speciale = True
        CampoComune.NomeCampo = "dsq1"
        CampoComune.NomeTabella = TabellaDB.NomeTabella
        CampoComune.TipoCampo = TipoCampo.NumeroVirgola
        CampoComune.ValoreCampo = 0
        CampoComune.ValoreCampoOLD = CampoComune.ValoreCampo
        ListaCampi.Add(CampoComune.NomeCampo, CampoComune)

        CampoComune = New CCampoControllo
        CampoComune.Indice = 0
        CampoComune.Speciale = True
        CampoComune.NomeCampo = "dsq2"
        CampoComune.NomeTabella = TabellaDB.NomeTabella
        CampoComune.TipoCampo = TipoCampo.NumeroVirgola
        CampoComune.ValoreCampo = 0
        CampoComune.ValoreCampoOLD = CampoComune.ValoreCampo
        ListaCampi.Add(CampoComune.NomeCampo, CampoComune)

        Return ListaCampi

    End Function
    ''' <summary>
    ''' Finds the highest columnindex in so_fields for this table among rows with eli=0 and returns
    ''' it plus one. For example, a highest value of 7 gives 8. With no rows, or a null top value,
    ''' it returns 0.
    ''' </summary>
    Public Function RecuperaINDColonna(ByVal NomeTabella As String, Sistema As CSistema) As Single

        ' Single quotes in the table name are doubled so the name stays inside the SQL string
        ' literal.
        Dim DT As DataTable = Sistema.Tabella("Select columnindex FROM so_fields WHERE eli=0 AND tablename='" & Replace(NomeTabella, "'", "''") & "' order by columnindex desc")
        If DT.Rows.Count = 0 Then
            Return 0
        End If
        If IsDBNull(DT.Rows(0).Item("columnindex")) = True Then
            Return 0
        End If
        ' The descending sort puts the largest index in the first row, so only row 0 is read. The
        ' sum is returned as Single.
        Return DT.Rows(0).Item("columnindex") + 1

    End Function
    ''' <summary>
    ''' Reads the largest ind in the named table and returns it plus one. For example, 41 gives 42.
    ''' An empty table or a null top value gives 1, unlike RecuperaINDColonna, which starts at 0.
    ''' The table must have gguid and ind columns for the query to succeed.
    ''' </summary>
    Public Function RecuperaIND(ByVal NomeTabella As String, Sistema As CSistema) As Single

        Dim DT As DataTable = Sistema.Tabella("Select top 1 gguid,ind FROM " & NomeTabella & " order by ind desc")
        If DT.Rows.Count = 0 Then
            Return 1
        End If
        If IsDBNull(DT.Rows(0).Item("ind")) = True Then
            Return 1
        End If
        Return DT.Rows(0).Item("ind") + 1

    End Function
    ''' <summary>
    ''' Returns the value as SQL literal text for the given field type. Any exception in the outer
    ''' block, and any type not listed, gives an empty string.
    ''' </summary>
    Public Function PreparaCampoDaSincronizzatore(ByVal Tipo As TipoCampo, ByVal TipoDB As TipoDataBase, ByVal Valore As Object) As String

        Try

            ' Nothing becomes NULL for dates and an empty quoted string for every other type.
            If IsNothing(Valore) = True Then
                If Tipo = TipoCampo.Data Then
                    Return "NULL"
                Else
                    Return "''"
                End If
            End If

            Select Case Tipo
                Case TipoCampo.Testo, TipoCampo.Nota, TipoCampo.Immagine, TipoCampo.Separatore, TipoCampo.Elenco, TipoCampo.Email, TipoCampo.ContatoreGlobale, TipoCampo.SottoTabella, TipoCampo.StatoDocumento, TipoCampo.Albero, TipoCampo.PosizioneGeografica, TipoCampo.Link, TipoCampo.Telefono, TipoCampo.ElencoStati, TipoCampo.File, TipoCampo.RipartitoreValore, TipoCampo.Firma, TipoCampo.ElencoCheck, TipoCampo.ElencoUtenti, TipoCampo.Pulsante, TipoCampo.Html
                    ' Text-like types are wrapped in single quotes, with each embedded quote
                    ' doubled. For example, O'Neil becomes 'O''Neil'.
                    Return "'" & Replace(Valore.ToString, "'", "''") & "'"
                ' A non-numeric value becomes 0. A decimal comma produced by ToString is swapped
                ' for a dot, so 3,5 is written as 3.5.
                Case TipoCampo.NumeroIntero, TipoCampo.NumeroVirgola, TipoCampo.Valuta, TipoCampo.Percentuale, TipoCampo.Colore, TipoCampo.NumeroInteroBIG
                    If IsNumeric(Valore) = False Then Return "0"
                    Return Replace(Valore.ToString, ",", ".")
                ' A numeric check value is written as 1 if it is nonzero and as 0 if it is zero.
                ' For example, -1 becomes 1.
                Case TipoCampo.Check
                    If IsNumeric(Valore) = False Then Return "0"
                    If Valore > 32767 Or Valore <> 0 Then Valore = 1
                    Return Replace(Valore.ToString, ",", ".")
                ' The value is read as a digit string: characters 1-4 are the year, 5-6 the month,
                ' 7-8 the day, 9-10 the hour, 11-12 the minute and 13-14 the second. The numeric
                ' check rejects any separators. The resulting DateTime is formatted by NT.NDATASQL
                ' for TipoDB.
                Case TipoCampo.Data
                    Try
                        If IsNumeric(Valore) = False Then Return "NULL"
                        ' Zero is taken as no date.
                        If Valore = 0 Then Return "NULL"
                        If Valore.ToString = "" Then Return "NULL"
                        If Valore.ToString = "''" Then Return "NULL"
                        With Valore.ToString
                            ' If the string has only 8 digits, Mid returns "" for the time parts
                            ' and Val gives 0, so the time becomes midnight. A month or day that
                            ' comes out as 0 makes the DateTime constructor throw, and the inner
                            ' Catch then returns NULL.
                            Return NT.NDATASQL(New DateTime(CInt(Val(Mid(.ToString, 1, 4))), CInt(Val(Mid(.ToString, 5, 2))), CInt(Val(Mid(.ToString, 7, 2))), CInt(Val(Mid(.ToString, 9, 2))), CInt(Val(Mid(.ToString, 11, 2))), CInt(Val(Mid(.ToString, 13, 2)))), TipoDB)
                        End With
                    Catch ex As Exception
                        Return "NULL"
                    End Try
                ' Types not covered above return an empty string rather than a literal.
                Case Else
                    Return ""
            End Select

        Catch ex As Exception
            Return ""
        End Try

    End Function

    End Class
