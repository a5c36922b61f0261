' Collects conversion helpers shared by the class. They turn fonts and grid layouts into
' string-keyed dictionaries, pull bracketed field tokens out of SQL and expression text, export a
' grid to a file, and format dates, numeric timestamps and booleans for SQL. Timestamps travel as
' Doubles whose digits read yyyyMMddHHmmss: NTID and TidToNum build them, and NumToTid reads them
' back. ORA supplies the UTC time that NTID stamps and that NumToTid falls back on. Field
' extraction is layered: EstraiListaCondizioni does the regex work, and the trigger, expression
' and dictionary helpers only gather its results.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraVerticalGrid.Rows
Imports Ionic.Zip
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports System.Text.RegularExpressions
Imports MoonSharp.Interpreter
Imports NCalc
Imports Newtonsoft.Json
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraCharts
Imports System.Drawing.Imaging
Imports DevExpress.Data
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraGauges.Core.Drawing
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraBars.Navigation

Partial Friend Class CPocketSell

    Public Function CARATTERE(Font As Font) As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {{"F", Font.Name}, {"S", Font.Size}, {"B", Font.Bold}, {"I", Font.Italic}, {"ST", Font.Strikeout}, {"U", Font.Underline}}
    End Function

    Public Function EstraiCampiDaTrigger(Trigger As Dictionary(Of String, Object)) As List(Of String)
        ' An empty trigger set gives an empty list. Otherwise each value must answer to the "sql"
        ' key. Tokens are deduplicated within one trigger's SQL but not across triggers, so the
        ' result can repeat a field.
        If Trigger.Count = 0 Then Return New List(Of String)
        Dim CampiDizionario As List(Of String) = New List(Of String)(Trigger.Keys)
        Dim CampiEstratti As List(Of String) = New List(Of String)
        For Each Campo As String In CampiDizionario
            Dim ListaCampi = EstraiListaCondizioni(Trigger(Campo)("sql").ToString())
            For Each CampoEstratto In ListaCampi
                CampiEstratti.Add(CampoEstratto)
            Next
        Next
        Return CampiEstratti
    End Function

    Public Function EsportaGriglia(Griglia As GridControl, ByRef errore As CErrore, Optional NomeFile As String = "Griglia") As Boolean
        ' Reset first, so a cancelled dialog returns False without carrying an error from an
        ' earlier call.
        errore.Reset()
        Try
            Dim SFD As New SaveFileDialog
            SFD.Filter = TR("TYPEEXPORTGRID")
            ' The package format is offered only when SuperU is False, or when the system is
            ' administrator or DebugMode is on. With an extension "abc" the appended filter reads
            ' "|abc file (*.abc)|*.abc".
            If NT.SuperU = False Or NT.Sistema.Amministratore Or DebugMode Then SFD.Filter &= Replace("|*n* file (*.*n*)|*.*n*", "*n*", LCase(MMain.EstensionePacchetto))
            SFD.Title = TR("SELECTFILENAME")
            SFD.CheckPathExists = True
            SFD.FileName = NT.Sistema.NomeSistema & "_" & NT.RimpiazzaCaratteriNomeFile(NomeFile)
            Dim result As DialogResult = SFD.ShowDialog()
            ' Cancelling or leaving the name empty returns False with no error code set.
            If SFD.FileName = "" Or result <> System.Windows.Forms.DialogResult.OK Then Return False
            ' The format is chosen only by the extension of the chosen name, case-insensitively.
            ' The fixed formats are tested before the package extension.
            Select Case UCase(SmontaPercorso(SFD.FileName).EstensioneFile)
                Case "XLSX"
                    Griglia.ExportToXlsx(SFD.FileName)
                Case "XLS"
                    Griglia.ExportToXls(SFD.FileName)
                Case "HTML"
                    Griglia.ExportToHtml(SFD.FileName)
                Case "PDF"
                    Griglia.ExportToPdf(SFD.FileName)
                Case "CSV"
                    ' CSV output uses a semicolon as the field separator.
                    Griglia.ExportToText(SFD.FileName, ";")
                Case UCase(MMain.EstensionePacchetto)
                    ' The grid's DataSource must be a DataTable. Any other source fails the
                    ' conversion and ends in E118.
                    Dim dt As DataTable = Griglia.DataSource
                    Dim Export As New Dictionary(Of String, Object)
                    Dim data As New JObject
                    data.Add("SEED", NT.Sistema.Seme)
                    data.Add("SSEED", CInt(MMain.SuperSEME))
                    data.Add("TEMPLATE", 0)
                    Export.Add("data", data)
                    Dim sincro As New CSincro
                    Dim sync_box = sincro.Estrai_RigheXSynBOX(Me.Sistema, dt, dt.TableName, errore, Nothing, Nothing)
                    ' A Nothing result from CSincro ends with False, leaving errore as that call
                    ' set it.
                    If IsNothing(sync_box) Then Return False
                    Export.Add("sync_box", sync_box)
                    Dim serializzato = JsonConvert.SerializeObject(Export)
                    ' The temp file is deleted first, so the archive holds only this export's
                    ' JSON.
                    If File.Exists(NT.PercorsoTemp & "estrazione.txt") Then File.Delete(NT.PercorsoTemp & "estrazione.txt")
                    File.WriteAllText(NT.PercorsoTemp & "estrazione.txt", serializzato)
                    Using zip1 As ZipFile = New ZipFile()
                        ' The empty directory path puts the entry at the root of the archive.
                        zip1.AddFile(NT.PercorsoTemp & "estrazione.txt", "")
                        zip1.Password = "dif33"
                        zip1.Save(SFD.FileName)
                    End Using
                ' Any other extension, such as a name typed with .txt, gives E117.
                Case Else
                    errore.CodiceErrore = "E117"
                    errore.MessaggioErrore = TR("UNKNOWNEXPORTTYPE")
                    Return False
            End Select
            Return True
        Catch ex As Exception
            ' Every exception, including dialog or file write failures, becomes E118 with its
            ' message.
            errore.CodiceErrore = "E118"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Each JObject needs an "exp" key. Duplicates found in different expressions are kept.
    ''' </summary>
    Public Function EstraiCampiDaEspressioni(Espressioni As List(Of JObject)) As List(Of String)
        Dim ListaEstrazione As List(Of String) = New List(Of String)
        For Each Espressione As JObject In Espressioni
            Dim Campi As List(Of String) = EstraiListaCondizioni(Espressione("exp").ToString())
            For Each Campo In Campi
                ListaEstrazione.Add(Campo)
            Next
        Next
        Return ListaEstrazione
    End Function

    Public Function EstraiParametriTabellaSchema(VistaGriglia As Views.Grid.GridView) As Dictionary(Of String, Object)
        Dim Tabella As New Dictionary(Of String, Object)
        ' The flag is stored as 1 or 0 rather than as a Boolean.
        If VistaGriglia.OptionsView.ColumnAutoWidth Then
            Tabella.Add("AW", 1)
        Else
            Tabella.Add("AW", 0)
        End If
        Tabella.Add("HR", VistaGriglia.RowHeight)
        ' Slot 0 stays Nothing and columns start at index 1, which is why every loop below starts
        ' at 1.
        Dim listaC(0) As GridColumn
        For Each c As GridColumn In VistaGriglia.Columns
            ReDim Preserve listaC(UBound(listaC) + 1)
            listaC(UBound(listaC)) = c
        Next
        ' An exchange sort that compares each pair in both orders and ends ascending by
        ' VisibleIndex. With indices 2,0: i=1,j=2 gives 2<0, no swap; i=2,j=1 gives 0<2, swap, so
        ' the result is 0,2. Hidden columns have VisibleIndex -1, so they sort first and are still
        ' written.
        For i = 1 To UBound(listaC)
            For j = 1 To UBound(listaC)
                If listaC(i).VisibleIndex < listaC(j).VisibleIndex Then
                    Dim t As GridColumn = listaC(i)
                    listaC(i) = listaC(j)
                    listaC(j) = t
                End If
            Next
        Next
        '-----------------------------------------------------------------------------
        Dim CO As New List(Of Dictionary(Of String, Object))
        For l = 1 To UBound(listaC)
            Dim C As New Dictionary(Of String, Object)
            C.Add("VI", listaC(l).VisibleIndex)
            C.Add("W", listaC(l).Width)
            C.Add("CT", NT.COLORE(listaC(l).AppearanceCell.ForeColor))
            C.Add("CS", NT.COLORE(listaC(l).AppearanceCell.BackColor))
            C.Add("F", NT.CARATTERE(listaC(l).AppearanceCell.Font))
            ' NC is written only for the two Tag types. Columns with any other Tag get no NC key.
            If TypeOf listaC(l).Tag Is CDati.CCampo Then
                C.Add("NC", DirectCast(listaC(l).Tag, CDati.CCampo).NomeCampo)
            ElseIf TypeOf listaC(l).Tag Is CDati.CCampoControllo Then
                C.Add("NC", DirectCast(listaC(l).Tag, CDati.CCampoControllo).NomeCampo)
            End If
            CO.Add(C)
        Next
        Tabella.Add("CO", CO)
        Return Tabella
    End Function

    Public Function EstraiListaCondizioni(Stringa As String) As List(Of String)
        Dim ListaRitorno As New List(Of String)
        If Stringa = "" Then Return ListaRitorno
        Dim Temp As String = Stringa
        ' A space is put between a closing and an opening bracket that touch, before any matching.
        Temp = Replace(Temp, "][", "] [")
        Temp = Replace(Temp, "}{", "} {")
        ' A token is $, [ or { followed by letters, digits, _, . or #, ending at ] or } or at a
        ' word boundary. So "$x1" matches with no closer, "[A B]" gives "[A", and a mixed "[A}" is
        ' accepted.
        Dim rgx As Regex = New Regex("[$\[\{][a-zA-Z0-9_.#]+(?:\]|\}|\b)")
        Dim m As Match = rgx.Match(Temp)
        While m.Success
            If ListaRitorno.Contains(m.Value) = False Then ListaRitorno.Add(m.Value)
            ' The matched text is removed before searching again, so the loop ends, and repeats
            ' are skipped by the check above. For example, "[A]+[A]*{B}" gives "[A]", "{B}".
            Temp = Temp.Remove(m.Index, m.Length)
            m = rgx.Match(Temp)
        End While
        Return ListaRitorno
    End Function

    ''' <summary>
    ''' True when a free SQL filter, put inside " AND (" and ")", stays inside those brackets: outside
    ''' quotes and [names] it closes no bracket it did not open, leaves none open and holds no comment
    ''' that could hide one. For example "(a=1 OR b=')')" is True, "a=1) OR (b=2" is False.
    ''' </summary>
    Public Function FiltroRacchiuso(Filtro As String) As Boolean
        Dim Livello As Integer = 0
        Dim Chiusura As String = ""
        For I As Integer = 1 To Len(Filtro)
            Dim C As String = Mid(Filtro, I, 1)
            ' Chiusura holds the closing character of an open quote or [name]. While it is set,
            ' every other character is ignored. A doubled quote as in 'O''Brien' closes and
            ' reopens, so it ends closed.
            If Chiusura <> "" Then
                If C = Chiusura Then Chiusura = ""
            ElseIf C = "'" Or C = """" Or C = "`" Then
                Chiusura = C
            ElseIf C = "[" Then
                Chiusura = "]"
            ElseIf C = "(" Then
                Livello += 1
            ElseIf C = ")" Then
                Livello -= 1
                If Livello < 0 Then Return False
            ElseIf Mid(Filtro, I, 2) = "--" Or Mid(Filtro, I, 2) = "/*" Then
                Return False
            End If
        Next
        ' An unterminated quote or [name] also gives False.
        Return Livello = 0 And Chiusura = ""
    End Function

    ''' <summary>
    ''' The keys cannot collide because EstraiListaCondizioni already drops repeats. Every value
    ''' starts as Nothing.
    ''' </summary>
    Public Function EstraiDizionarioCondizioni(Stringa As String) As Dictionary(Of String, String)
        Dim ListaRitorno As List(Of String) = EstraiListaCondizioni(Stringa)
        Dim DizionarioRitorno = New Dictionary(Of String, String)
        For Each Elemento In ListaRitorno
            DizionarioRitorno.Add(Elemento, Nothing)
        Next
        Return DizionarioRitorno
    End Function

    ''' <summary>
    ''' DBNull maps to 0 here, to a fixed date in CheckDateDBNull and to "" in CheckStringDBNull.
    ''' Any other value, Nothing included, passes through unchanged.
    ''' </summary>
    Public Function CheckValueDBNull(Value) As Object
        If IsDBNull(Value) Then
            Return 0
        Else
            Return Value
        End If
    End Function

    Public Function CheckDateDBNull(Value) As Object
        If IsDBNull(Value) Then
            Return New Date(1900, 1, 1)
        Else
            Return Value
        End If
    End Function

    Public Function CheckStringDBNull(Value) As Object
        If IsDBNull(Value) Then
            Return ""
        Else
            Return Value
        End If
    End Function

    Public Function TidToNum(ByRef Data As DateTime) As Double
        ' Nothing for a Date is Date.MinValue. It is replaced by local Now and, being ByRef,
        ' written back to the caller's variable.
        If Data = Nothing Then
            Data = Now()
        End If
        Dim Anno As String = Format(Year(Data), "0000")
        Dim Mese As String = Format(Month(Data), "00")
        Dim Giorno As String = Format(Data, "dd")
        Dim Ora As String = Format(Hour(Data), "00")
        Dim Minuto As String = Format(Minute(Data), "00")
        Dim Secondo As String = Format(Second(Data), "00")
        ' Concatenating the padded parts gives 14 digits. A time of 09:05:03, for example, ends
        ' the number in 090503.
        Return CDbl(Anno & Mese & Giorno & Ora & Minuto & Secondo)
    End Function


    Public Function NumToTid(DataNumero As Double, Optional RitornaErrore As Boolean = False) As Date
        ' The parts are read back at fixed positions, so only the 14-digit form converts. Shorter
        ' input or an invalid part throws, and the catch below handles it.
        Dim tmp As String = CStr(DataNumero)
        Dim Anno As String = Left(tmp, 4)
        Dim Mese As String = Mid(tmp, 5, 2)
        Dim Giorno As String = Mid(tmp, 7, 2)
        Dim Ora As String = Mid(tmp, 9, 2)
        Dim Minuto As String = Mid(tmp, 11, 2)
        Dim Secondo As String = Mid(tmp, 13, 2)
        Try
            Return New Date(CInt(Anno), CInt(Mese), CInt(Giorno), CInt(Ora), CInt(Minuto), CInt(Secondo))
        Catch ex As Exception
            ' Returning Nothing from a Date function gives Date.MinValue. Otherwise the current
            ' UTC time from ORA stands in.
            If RitornaErrore Then
                Return Nothing
            Else
                Return Me.ORA()
            End If
        End Try
    End Function

    Public Function NPAR(Valore As String) As String
        Valore = Replace(Valore, "[", "")
        Valore = Replace(Valore, "]", "")
        Valore = Replace(Valore, "{", "")
        Valore = Replace(Valore, "}", "")
        ' A Nothing result becomes "", so callers always get a string.
        If IsNothing(Valore) Then Valore = ""
        Return Valore
    End Function

    Public Function NDATASQL(Data As Date, TipoDB As CDati.TipoDataBase) As String
        ' Both databases get the value in single quotes. Access gets dashed date parts, SQL Server
        ' gets the unseparated yyyyMMdd form with no trailing space, and any other type gets "".
        If TipoDB = CDati.TipoDataBase.Access Then
            '--------------------------------------
            Return " " & "'" & Format(Data, "yyyy-MM-dd HH:mm:ss") & "' "
            '--------------------------------------
        ElseIf TipoDB = CDati.TipoDataBase.SQLServer Then
            '--------------------------------------
            Return " " & "'" & Format(Data, "yyyyMMdd ") & Format(Data.Hour, "00") & ":" & Format(Data.Minute, "00") & ":" & Format(Data.Second, "00") & "'"
            '--------------------------------------
        Else
            Return ""
        End If
    End Function

    Public Function NLOWKDIR(Dizionario As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Dim ListaDir = New List(Of String)(Dizionario.Keys)
        Try
            Dim DizionarioTemp As New Dictionary(Of String, Object)
            For Each t In ListaDir
                DizionarioTemp.Add(LCase(t), Dizionario(t))
            Next
            Return DizionarioTemp
        Catch ex As Exception
            Return Dizionario
        End Try
    End Function

    Public Function NDATA(Data As Date) As String
        '########################
        'Ritorna la data formattata comprendendo anche ore e minuti
        '########################
        If IsNothing(Sistema) Then
            ' With no Sistema set, the Access #...# literal form is used.
            Return " " & "#" & Format(Data, "yyyy-MM-dd HH:mm:ss") & "# "
        Else
            If Sistema.TipoDB = CDati.TipoDataBase.Access Then
                '--------------------------------------
                Return " " & "#" & Format(Data, "yyyy-MM-dd HH:mm:ss") & "# "
                '--------------------------------------
            ElseIf Sistema.TipoDB = CDati.TipoDataBase.SQLServer Then
                '--------------------------------------
                Return " " & "'" & Format(Data, "yyyyMMdd HH:mm:ss") & "' "
                '--------------------------------------
            Else
                Return ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds the same 14-digit form as TidToNum, but from the UTC time given by ORA.
    ''' </summary>
    Public Function NTID() As Double
        Dim Data As Date = Me.ORA()
        If Data = Nothing Then
            Data = Now()
        End If
        Dim Anno As String = Format(Year(Data), "0000")
        Dim Mese As String = Format(Month(Data), "00")
        Dim Giorno As String = Format(Data, "dd")
        Dim Ora As String = Format(Hour(Data), "00")
        Dim Minuto As String = Format(Minute(Data), "00")
        Dim Secondo As String = Format(Second(Data), "00")
        Return CDbl(Anno & Mese & Giorno & Ora & Minuto & Secondo)
    End Function

    Public Function ORA() As Date
        ' Converts the local current time to UTC.
        Return TimeZone.CurrentTimeZone.ToUniversalTime(Now())
    End Function

    Public Function NPER(Permesso As Double, Sistema As CSistema) As Boolean
        If Permesso = 0 Then Return False
        ' A bitwise And of the two values after CLng rounding: permission 6 with category 4 gives
        ' 4, so True; with category 1 it gives 0, so False.
        If CLng(Permesso) And CLng(Sistema.CategoriaUtente) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function NPER(Permesso As Double) As Boolean
        If Permesso = 0 Then Return False
        ' With no system loaded, every nonzero permission is granted.
        If IsNothing(NT.Sistema) Then Return True
        If CLng(Permesso) And CLng(NT.Sistema.CategoriaUtente) Then
            Return True
        Else
            Return False
        End If
    End Function


    Public Function NPER(Permesso As Double, CategoriaUtente As Double) As Boolean
        If Permesso = 0 Then Return False
        If CLng(Permesso) And CLng(CategoriaUtente) Then
            Return True
        Else
            Return False
        End If
    End Function


    Public Function CONVAP(Valore As String) As String
        ' Doubling single quotes keeps a value such as O'Neil inside one SQL literal as O''Neil.
        Return Replace(Valore, "'", "''")
    End Function


    Public Function CONVBO(Valore As Integer) As Boolean
        If Valore = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Only the exact text "1" is True. "true" or " 1" give False.
    ''' </summary>
    Public Function CONVBO(Valore As String) As Boolean
        If Valore = "1" Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function CONVBO(Valore As Boolean) As Integer
        If Valore = True Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' The text is cut to Spazi characters, then padded to exactly that length: "abc" with 5 runs
    ''' i=3 to 4 and gives "abc" plus two spaces, and "abcdef" with 3 gives "abc".
    ''' </summary>
    Public Function StringaConSpazi(Stringa As String, Spazi As Integer) As String
        Dim ret As String = Mid(Stringa, 1, Spazi)
        For i = Len(ret) To Spazi - 1
            ret = ret + " "
        Next
        Return ret
    End Function


    Public Function RAD(Angolo As Double) As Double
        ' 180 degrees gives π.
        RAD = Angolo * Math.PI / 180
    End Function

    Public Function CONVI(Valore As Double) As String
        ' Under a decimal-comma culture, 1.5 prints as "1,5" and is returned as "1.5". ToString
        ' adds no group separators, so only the decimal mark is affected.
        Return Replace(Valore.ToString(), ",", ".")
    End Function

    Property Localita As String
        Get
            ' Reads and writes _Localita with no checks.
            Return _Localita
        End Get
        Set(value As String)
            _Localita = value
        End Set
    End Property


End Class
