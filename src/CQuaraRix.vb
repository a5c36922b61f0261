' Provides machine and startup helpers: a drive serial number, a startup statistics request,
' compiling Visual Basic script source into an in-memory assembly, and reading spreadsheet rows
' that match a search key. GeneraScript gets its compiler settings from ParametriScript, compiles
' the source, then creates the class that matches the requested TipoScript. GeneraScript and
' LeggiFileExcel share one error pattern: they reset the ByRef CErrore on entry, and on failure
' they set a code and message and return Nothing.
Imports System.CodeDom.Compiler
Imports System.Reflection
Imports DevExpress.Spreadsheet

Partial Class CPocketSell




    ''' <summary>
    ''' Reads the volume serial of the drive that holds _PercorsoProgramma through the late-bound
    ''' Scripting.FileSystemObject COM object. Math.Abs makes the text non-negative, so the "-1"
    ''' returned for a drive that is not ready can never be mistaken for a real serial.
    ''' </summary>
    Public Function LeggiSerialePC() As String

        With CreateObject("Scripting.FileSystemObject")
            With .GetDrive(.GetDriveName(_PercorsoProgramma))
                If .IsReady Then Return Math.Abs(.SerialNumber).ToString Else Return "-1"
            End With
        End With

    End Function

    ''' <summary>
    ''' Sends a fire-and-forget "open" event to the statistics endpoint, and only when not in debug
    ''' mode. Any exception is discarded, so the caller never sees a failure.
    ''' </summary>
    Public Sub InformaAvvio()

        Try

            If DebugMode = False Then

                Dim Path As String = ""
                Dim AddDB As String = ""

                ' Only cloud systems add the database name; for example, NomeSistema "Demo" gives
                ' "&db=Demo" at the end of the query.
                If NT.Sistema.Cloud = True Then AddDB = "&db=" & NT.Sistema.NomeSistema

                ' An IdAccount of 0 on the current account leaves out user_mail. Otherwise the
                ' user name is added percent-escaped, and a Nothing name becomes an empty value.
                If NT.AccountMCP.Item(NT.AccountAttuale).IdAccount = 0 Then
                    Path = "https://app.quararix.com/_master/?action=stat&system=" & LCase(SiglaProgramma) & "&ida=" & NT.IDAnonimo & "&event=open&lang=" & Lingua & "&seed=" & NT.Sistema.Seme & "&locale=" & NT.Lingua & "_" & UCase(NT.Localita) & "&dos=Windows" & AddDB
                Else
                    Path = "https://app.quararix.com/_master/?action=stat&system=" & LCase(SiglaProgramma) & "&ida=" & NT.IDAnonimo & "&user_mail=" & Uri.EscapeDataString(If(NT.Sistema.NomeUtente, "")) & "&event=open&lang=" & Lingua & "&seed=" & NT.Sistema.Seme & "&locale=" & NT.Lingua & "_" & UCase(NT.Localita) & "&dos=Windows" & AddDB
                End If

                ' The returned task is not awaited, so this method does not wait for the response,
                ' and the Try only covers building the request and starting it.
                CreaConnessioneHTTP(Path).GetResponseAsync()

            End If

        Catch ex As Exception

        End Try

    End Sub

    Public Sub InformaChiusura()

    End Sub

    Public Sub InformaNuovaInstallazione()

    End Sub

    ''' <summary>
    ''' Builds the compiler settings that every script compilation uses. It references the core
    ''' framework assemblies, the DevExpress assemblies in the program folder and the program's own
    ''' executable.
    ''' </summary>
    Private Function ParametriScript() As CodeDom.Compiler.CompilerParameters

        Dim cp As New System.CodeDom.Compiler.CompilerParameters

        cp.ReferencedAssemblies.Add("System.dll")
        cp.ReferencedAssemblies.Add("system.xml.dll")
        cp.ReferencedAssemblies.Add("system.data.dll")
        cp.ReferencedAssemblies.Add("microsoft.visualbasic.dll")
        cp.ReferencedAssemblies.Add("system.windows.forms.dll")
        ' PercorsoProgramma is joined directly to the file name, so it must already end with a
        ' path separator.
        cp.ReferencedAssemblies.Add(PercorsoProgramma & "DevExpress.Utils.v15.2.dll")
        cp.ReferencedAssemblies.Add(PercorsoProgramma & "DevExpress.XtraGrid.v15.2.dll")
        cp.ReferencedAssemblies.Add(PercorsoProgramma & "DevExpress.XtraEditors.v15.2.dll")
        cp.ReferencedAssemblies.Add(PercorsoProgramma & "DevExpress.Data.v15.2.dll")

        cp.TreatWarningsAsErrors = False
        ' Scripts compile as a class library, so they need no entry point.
        cp.CompilerOptions = "/t:library"
        'True - memory generation, false - external file generation
        cp.GenerateInMemory = True
        ' The file names the assembly: Zenrerex.Script is the friend (InternalsVisibleTo) that sees IScript, FMain...
        cp.OutputAssembly = PercorsoTemp & "Zenrerex.Script.dll"

        ' Referencing the running executable, by its lowercased name, lets script code use the
        ' program's own types.
        cp.ReferencedAssemblies.Add(PercorsoProgramma & LCase(NomeProgramma) & ".exe")

        Return cp

    End Function

    ''' <summary>
    ''' Turns script source into a live IScript object. The source is decrypted first if it is
    ''' flagged as encrypted, then compiled with ParametriScript. If compilation succeeds, an
    ''' instance of the class that the TipoScript event family expects is created.
    ''' </summary>
    Public Function GeneraScript(CorpoScript As String, IsCriptato As Boolean, Tipo As TipoScript, ByRef errore As CErrore) As IScript

        Dim CodiceScript As String
        Dim OSScript As IScript

        errore.Reset()

        Try

            If IsCriptato = True Then
                ' Decryption is called with an empty second argument; the plain text it returns is
                ' what gets compiled.
                CodiceScript = DECRIPTA(CorpoScript, "")
            Else
                CodiceScript = CorpoScript
            End If

            'Genero il codice script
            'VBCodeProvider
            Using VBProvider As New Microsoft.VisualBasic.VBCodeProvider

                'Compilo il codice
                Dim cr As System.CodeDom.Compiler.CompilerResults = VBProvider.CompileAssemblyFromSource(ParametriScript(), CodiceScript)

                'Gestione degli errori
                If cr.Errors.HasErrors Then
                    'Uno degli errori
                    Dim strErrorMsg As Text.StringBuilder = New Text.StringBuilder()
                    Dim err As CompilerError

                    ' Every compiler error is collected, not just the first, so the message lists
                    ' them all.
                    For Each err In cr.Errors
                        strErrorMsg.AppendFormat("Line {0}: {1}", err.Line, err.ErrorText)
                        strErrorMsg.AppendLine()
                    Next

                    ' Compilation errors use code EAAA, which keeps them apart from the E305 code
                    ' used for runtime exceptions below.
                    errore.CodiceErrore = "EAAA"
                    errore.MessaggioErrore = strErrorMsg.ToString
                    Return Nothing
                End If

                'Ok, ho compilato tutto correttamente, e ottengo l'elenco delle funzioni
                Dim AssemblyCompilato As Assembly = cr.CompiledAssembly

                'Devo caricare solo le funzioni che servono
                OSScript = Nothing

                ' The class name depends on the event family. Card events use CScript_Card, card
                ' field edits use CScript_FieldCard, table row events use CScript_Row, and row
                ' field changes use CScript_FieldRow. Program and sync start/end events use
                ' CScript_Program, row archiving uses CScript_GGUIDRow, and incoming sync data
                ' uses CScript_DataSync or CScript_DeleteSync. The names have no namespace, so the
                ' script must declare these classes at the root.
                Select Case Tipo

                    Case TipoScript.NuovaScheda
                        ' Assembly.CreateInstance returns Nothing when the script lacks the named
                        ' class. In that case the method returns Nothing with no error code set.
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Card")
                    Case TipoScript.ApriScheda
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Card")
                    Case TipoScript.PreSalvataggioScheda
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Card")
                    Case TipoScript.AcquisizioneContatoreScheda
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Card")
                    Case TipoScript.PostSalvataggioScheda
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Card")
                    Case TipoScript.PreCestinoScheda
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Card")
                    Case TipoScript.PostCestinoScheda
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Card")
                    Case TipoScript.PreEliminazioneScheda
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Card")
                    Case TipoScript.PostEliminazioneScheda
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Card")
                    Case TipoScript.RipristinoScheda
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Card")
                    Case TipoScript.PreStampaScheda
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Card")
                    Case TipoScript.PostStampaScheda
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Card")
                    Case TipoScript.AzioneScheda
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Card")
                    Case TipoScript.AzioneStampaScheda
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Card")
                    Case TipoScript.ChiudiScheda
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Card")
                    Case TipoScript.ValoreInModificaScheda
                        OSScript = AssemblyCompilato.CreateInstance("CScript_FieldCard")
                    Case TipoScript.ValoreCambiatoScheda
                        OSScript = AssemblyCompilato.CreateInstance("CScript_FieldCard")

                    Case TipoScript.AggiuntaRigaTabella
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Row")
                    Case TipoScript.PreSalvataggioRigaTabella
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Row")
                    Case TipoScript.AcquisizioneContatoreRiga
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Row")
                    Case TipoScript.PostSalvataggioRigaTabella
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Row")
                    Case TipoScript.PreCestinoRitaTabella
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Row")
                    Case TipoScript.PostCestinoRigaTabella
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Row")
                    Case TipoScript.RipristinoRigaTabella
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Row")
                    Case TipoScript.PreEliminazioneRigaTabella
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Row")
                    Case TipoScript.PostEliminazioneRigaTabella
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Row")
                    Case TipoScript.AzioneRigaTabella
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Row")
                    Case TipoScript.ValoreCambiatoRigaTabella
                        OSScript = AssemblyCompilato.CreateInstance("CScript_FieldRow")

                    Case TipoScript.AperturaDataBase
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Program")
                    Case TipoScript.AperturaProgramma
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Program")
                    Case TipoScript.ChiusuraProgramma
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Program")
                    Case TipoScript.AzioneProgramma
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Program")

                    Case TipoScript.PreArchiviazioneScheda
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Card")
                    Case TipoScript.PostArchiviazioneScheda
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Card")
                    Case TipoScript.PreArchiviazioneRiga
                        OSScript = AssemblyCompilato.CreateInstance("CScript_GGUIDRow")
                    Case TipoScript.PostArchiviazioneRiga
                        OSScript = AssemblyCompilato.CreateInstance("CScript_GGUIDRow")
                    Case TipoScript.RicezioneNuoviDatiSync
                        OSScript = AssemblyCompilato.CreateInstance("CScript_DataSync")
                    Case TipoScript.RicezioneAggiornamentiDatiSync
                        OSScript = AssemblyCompilato.CreateInstance("CScript_DataSync")
                    Case TipoScript.InizioSincronizzazione
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Program")
                    Case TipoScript.FineSincronizzazione
                        OSScript = AssemblyCompilato.CreateInstance("CScript_Program")

                    Case TipoScript.RicezioneEliminazioneDatiSync
                        OSScript = AssemblyCompilato.CreateInstance("CScript_DeleteSync")

                End Select

                ' A TipoScript not listed above also leaves OSScript as Nothing, again with errore
                ' still reset.
                Return OSScript

            End Using

        Catch ex As Exception
            ' Any exception, including decryption failure or a created object that cannot be
            ' assigned to IScript, is reported as E305.
            errore.CodiceErrore = "E305"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Loads the file into a SpreadsheetControl and, for each cell whose content matches
    ''' ChiaveRicerca, returns that cell's row as a dictionary keyed by column index. With an empty
    ''' key, it returns an empty list rather than Nothing.
    ''' </summary>
    Public Function LeggiFileExcel(PercorsoFile As String, ByRef errore As CErrore, Optional ChiaveRicerca As String = "") As List(Of Dictionary(Of Integer, Object))

        errore.Reset()

        Dim Ris As List(Of Dictionary(Of Integer, Object)) = New List(Of Dictionary(Of Integer, Object))
        Dim Wb As DevExpress.XtraSpreadsheet.SpreadsheetControl = Nothing

        Try

            Wb = New DevExpress.XtraSpreadsheet.SpreadsheetControl

            Wb.LoadDocument(PercorsoFile)

            If ChiaveRicerca <> "" Then

                Dim Risultato As IEnumerable(Of DevExpress.Spreadsheet.Cell) = Wb.Document.Search(ChiaveRicerca)

                ' The result has one entry per matching cell. If the key appears twice in the same
                ' row, that row is added twice.
                For Each Riga As Cell In Risultato

                    Dim NuovaRiga = New Dictionary(Of Integer, Object)

                    Dim NumeroCella As Integer = 0
                    Dim Lavora As Boolean = True

                    Do While Lavora = True

                        ' Values come from the matched cell's worksheet at its row index,
                        ' starting at column 0.
                        Dim ValoreCella As CellValue = Riga.Worksheet.GetCellValue(NumeroCella, Riga.RowIndex)

                        ' Reading stops at the first empty cell. For example, a row holding "A",
                        ' 10, empty, "x" gives keys 0 and 1 only. A row whose first column is
                        ' empty gives an empty dictionary, which is still added.
                        If ValoreCella.IsEmpty Then
                            Lavora = False
                        Else

                            ' A value of none of these four kinds adds nothing, but the column
                            ' counter still advances, so the keys can have gaps.
                            If ValoreCella.IsText Then NuovaRiga.Add(NumeroCella, ValoreCella.TextValue)
                            If ValoreCella.IsNumeric Then NuovaRiga.Add(NumeroCella, ValoreCella.NumericValue)
                            If ValoreCella.IsBoolean Then NuovaRiga.Add(NumeroCella, ValoreCella.BooleanValue)
                            If ValoreCella.IsDateTime Then NuovaRiga.Add(NumeroCella, ValoreCella.DateTimeValue)

                        End If

                        NumeroCella += 1

                    Loop

                    Ris.Add(NuovaRiga)

                Next

            End If

            ' The control is disposed on success here, and on failure in the Catch, so it is
            ' released on both paths.
            Wb.Dispose()
            Wb = Nothing

            Return Ris

        Catch ex As Exception
            If Wb IsNot Nothing Then Wb.Dispose()
            ' Any load or read failure gives code EEXCEL and returns Nothing instead of a partial
            ' list.
            errore.CodiceErrore = "EEXCEL"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function

End Class
