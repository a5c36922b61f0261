Imports System.IO
Imports Microsoft.VisualBasic.ApplicationServices

Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Prepares the program, then runs the first-installation wizard when no account exists yet and
        ''' the login dialog. The program ends here when the login dialog opens no system.
        ''' </summary>
        Private Sub MyApplication_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
            Prepara(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), MMain.SiglaProgramma) & Path.DirectorySeparatorChar)
            If e.CommandLine.Count > 0 Then MMain.PacchettoDaAprire = e.CommandLine(0)

            If NT.AccountMCP Is Nothing OrElse NT.AccountMCP.Count = 0 Then
                MMain.PrimaPartenza = True
                Dim Installazione As New FStart With {.Storia = FStart.TipoStoria.NuovaInstallazione}
                Installazione.ShowDialog()
                NT.AccountMCP = NT.CaricaSettaggiMCP(NT.CNMCP, MMain.Errore)
                If NT.AccountMCP Is Nothing OrElse NT.AccountMCP.Count = 0 Then
                    e.Cancel = True
                    Return
                End If
            End If

            Dim Accesso As New FSplash
            Accesso.ShowDialog()
            If NT.Sistema Is Nothing Then e.Cancel = True
        End Sub

        ''' <summary>
        ''' Sets the program's folders under Documenti (ending with a separator), the language, the data
        ''' layer, the settings and printer databases and the accounts they hold.
        ''' </summary>
        Friend Shared Sub Prepara(Documenti As String)
            Dim S As String = Path.DirectorySeparatorChar
            NT.PercorsoProgramma = Path.GetDirectoryName(GetType(MyApplication).Assembly.Location) & S
            NT.VolumeProgramma = Path.GetPathRoot(NT.PercorsoProgramma).TrimEnd(Path.DirectorySeparatorChar)
            NT.PercorsoDataBase = Documenti & "Database" & S
            NT.PercorsoTemp = Documenti & "Temp" & S
            NT.PercorsoTempUpdate = Documenti & "TempUpdate" & S
            NT.PercorsoReport = Documenti & "Report" & S
            NT.PercorsoTool = Documenti & "Tool" & S
            NT.PercorsoRewind = Documenti & "Rewind" & S
            NT.PercorsoDesktop = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & S
            NT.PercorsoFileStandard = "*"
            ' Defaults a new database takes (CSistema.LeggiSettaggi), the same as CSistema's own.
            NT.SalvaFileInDB = True : NT.DimensioneThumb = 120 : NT.CreaThumb = True
            For Each Cartella As String In {NT.PercorsoDataBase, NT.PercorsoTemp, NT.PercorsoTempUpdate, NT.PercorsoReport, NT.PercorsoTool, NT.PercorsoRewind}
                Directory.CreateDirectory(Cartella)
            Next

            NT.Localita = Globalization.RegionInfo.CurrentRegion.TwoLetterISORegionName
            NT.Lingua = Replace(Globalization.CultureInfo.CurrentUICulture.TwoLetterISOLanguageName, "iv", "en")
            MMain.DB = New CDati
            MMain.DB.Inizializza()

            ' The settings database keeps the accounts in its single-row table MCP; the printer database
            ' is the scratch database of the print tables. Both are made empty when missing.
            If Not File.Exists(Documenti & "printer.mdb") Then File.WriteAllBytes(Documenti & "printer.mdb", New Byte() {})
            NT.PercorsoCNP = Documenti & "printer.mdb"
            Dim NuovoMCP As Boolean = Not File.Exists(Documenti & "settings.mdb")
            If NuovoMCP Then File.WriteAllBytes(Documenti & "settings.mdb", New Byte() {})
            NT.PercorsoMCP = Documenti & "settings.mdb"
            If NuovoMCP Then
                Using CMD As New OleDb.OleDbCommand("CREATE TABLE MCP (id COUNTER PRIMARY KEY, [Data] OLEOBJECT)", NT.CNMCP)
                    CMD.ExecuteNonQuery()
                End Using
            End If
            NT.AccountMCP = NT.CaricaSettaggiMCP(NT.CNMCP, MMain.Errore)
            MMain.CaricaFrammentiLUA()
        End Sub

    End Class

End Namespace
