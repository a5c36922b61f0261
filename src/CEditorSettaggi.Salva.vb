' Copies the settings editor's grid values into the shared MMain.NT configuration and persists
' them. Salva first commits pending grid edits and checks the file-storage folder. It then copies
' each row's value into MMain.NT or MMain.NT.Sistema and stores the color rows as ARGB integers in
' ParametriUtente. Finally it runs the save and reload routines in a fixed order. Every failure
' returns False with the code and message written into the errore object passed by reference, and
' any exception becomes code E330.
Imports Microsoft.Win32
Imports MoonSharp.Interpreter
Imports DevExpress.XtraRichEdit
Imports System.IO

Partial Friend Class CEditorSettaggi
    Inherits System.Windows.Forms.UserControl
    Implements IOpzioni

    ''' <summary>
    ''' Returns True only when validation passes and every save step in the chain succeeds; the
    ''' caller reads errore to learn why a False result happened.
    ''' </summary>
    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean Implements IOpzioni.Salva

        ' Clearing errore first means a True result leaves it in its reset state, while every
        ' False path below fills it before returning.
        errore.Reset()
        Try

            ' Closing and posting each of the three grids' active editors pushes a value still
            ' being typed into its row, so the reads below see the user's last edit instead of the
            ' previous value.
            VGridControl1.CloseEditor()
            VGridControl1.PostEditor()
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            VGridControl3.CloseEditor()
            VGridControl3.PostEditor()

            ' When row29, later stored as SalvaFileInDB, is False, files are kept in a folder, so
            ' row30 must name an existing directory. An empty path and a missing directory both
            ' give E951X with the same message, and both return before any setting is assigned,
            ' leaving MMain.NT unchanged.
            If row29.Properties.Value = False Then
                If row30.Properties.Value = "" Then
                    errore.CodiceErrore = "E951X"
                    errore.MessaggioErrore = MMain.NT.TR("NOPATHFILE")
                    Return False
                ElseIf Directory.Exists(row30.Properties.Value) = False Then
                    errore.CodiceErrore = "E951X"
                    errore.MessaggioErrore = MMain.NT.TR("NOPATHFILE")
                    Return False
                End If
            End If

            ' Each row value is an Object converted implicitly to the target property's type; a
            ' value that cannot convert throws and ends in the E330 handler, with the assignments
            ' made so far kept in memory.
            MMain.NT.Sistema.TokenSync = row52.Properties.Value
            MMain.NT.Sistema.RielaboraDatiCloud2 = row.Properties.Value
            MMain.NT.Sistema.SincronizzaSuSalva = row28.Properties.Value
            MMain.NT.Sistema.SincronizzaSuApertura = row37.Properties.Value
            MMain.NT.Sistema.SincronizzazioneAutomatica = row39.Properties.Value
            MMain.NT.Sistema.OreCompensazioneSincronizzazione = row40.Properties.Value
            MMain.NT.ScaricaBeta = row36.Properties.Value
            MMain.NT.ScaricaAggiornamenti = row41.Properties.Value
            MMain.NT.Sistema.SalvaFileInDB = row29.Properties.Value
            MMain.NT.Sistema.PercorsoSalvataggioFile = row30.Properties.Value
            MMain.NT.Sistema.ScaricaFileSubito = row33.Properties.Value
            MMain.NT.Sistema.TabellaTraduzioniDataBase = row49.Properties.Value
            MMain.NT.Sistema.CampoChiaveTraduzioniDataBase = row51.Properties.Value
            MMain.NT.Sistema.CampoSpecialeTraduzioniDataBase = row50.Properties.Value
            MMain.NT.Sistema.CreaThumb = row47.Properties.Value
            MMain.NT.Sistema.DimensioneThumb = row48.Properties.Value
            MMain.NT.Proxy = row26.Properties.Value
            MMain.NT.PortaProxy = row27.Properties.Value
            MMain.NT.Lingua = row32.Properties.Value

            ' TipoBackup is picked by comparing the row's text with translated labels:
            ' NOTHINGBACKUP gives 0 and CLOSEPRBACKUP gives 1; any other text leaves TipoBackup at
            ' its previous value.
            If row24.Properties.Value = MMain.NT.TR("NOTHINGBACKUP") Then MMain.NT.Sistema.TipoBackup = 0
            If row24.Properties.Value = MMain.NT.TR("CLOSEPRBACKUP") Then MMain.NT.Sistema.TipoBackup = 1
            MMain.NT.Sistema.CartellaBackup = row23.Properties.Value
            MMain.NT.Sistema.ChiaveAI = row43.Properties.Value
            MMain.NT.Sistema.ModelloAI = row45.Properties.Value
            MMain.NT.Sistema.UtentiAI = row44.Properties.Value
            MMain.NT.Sistema.ServiziAI = row46.Properties.Value
            MMain.NT.Sistema.VediBenvenuto = MMain.NT.CONVBO(row25.Properties.Value)

            ' Each color row is stored under a short key as the Int32 from ToArgb, so opaque pure
            ' red gives -65536. TryGetValue with Nothing serves only as an existence test:
            ' existing keys are overwritten and missing ones added, so after these lines
            ' ParametriUtente holds all 22 color keys.
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CS", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CS") = CInt(row1.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CS", CInt(row1.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CSF", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CSF") = CInt(row2.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CSF", CInt(row2.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CTF", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CTF") = CInt(row3.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CTF", CInt(row3.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CCSF", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CCSF") = CInt(row4.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CCSF", CInt(row4.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CTFF", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CTFF") = CInt(row5.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CTFF", CInt(row5.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CSFF", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CSFF") = CInt(row6.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CSFF", CInt(row6.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CTE", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CTE") = CInt(row7.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CTE", CInt(row7.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CBC", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CBC") = CInt(row8.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CBC", CInt(row8.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CDI", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CDI") = CInt(row9.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CDI", CInt(row9.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CTC", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CTC") = CInt(row10.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CTC", CInt(row10.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CSC", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CSC") = CInt(row11.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CSC", CInt(row11.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CTFR", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CTFR") = CInt(row12.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CTFR", CInt(row12.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CSFR", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CSFR") = CInt(row13.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CSFR", CInt(row13.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CTSR", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CTSR") = CInt(row14.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CTSR", CInt(row14.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CSSR", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CSSR") = CInt(row15.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CSSR", CInt(row15.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CTI", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CTI") = CInt(row16.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CTI", CInt(row16.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CSI", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CSI") = CInt(row17.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CSI", CInt(row17.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CFI", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CFI") = CInt(row18.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CFI", CInt(row18.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CSM", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CSM") = CInt(row19.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CSM", CInt(row19.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CVG", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CVG") = CInt(row20.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CVG", CInt(row20.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CVH", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CVH") = CInt(row21.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CVH", CInt(row21.Properties.Value.toargb))
            If MMain.NT.Sistema.ParametriUtente.TryGetValue("CVS", Nothing) Then MMain.NT.Sistema.ParametriUtente.Item("CVS") = CInt(row22.Properties.Value.toargb) Else MMain.NT.Sistema.ParametriUtente.Add("CVS", CInt(row22.Properties.Value.toargb))

            ' The steps run in order: both settings saves, the MCP save with the current account,
            ' then CaricaColori reloading colors from the values just stored. The first step that
            ' returns False stops the chain with errore already filled by that step; earlier saves
            ' are not undone and in-memory values stay changed.
            If MMain.NT.Sistema.SalvaSettaggi(errore) = False Then Return False
            If MMain.NT.Sistema.SalvaSettaggiSO(errore) = False Then Return False
            If MMain.NT.SalvaSettaggiMCP(MMain.NT.AccountMCP, MMain.NT.CNMCP, errore) = False Then Return False
            If MMain.NT.Sistema.CaricaColori(errore) = False Then Return False
            ' Reloads the database translation setup after the table and field names were assigned
            ' above; its result is not checked, so it can only make Salva fail by throwing.
            MMain.NT.Sistema.CaricaTraduzioneDataBase()

        Catch ex As Exception
            ' Reached by any exception, including a row value without a usable ToArgb, and reports
            ' the exception text under E330.
            errore.CodiceErrore = "E330"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        ' Reached only after validation, all assignments and every save and reload step have
        ' completed.
        Return True
    End Function

End Class
