' Fills the three vertical property grids of the settings editor from the current values held in
' MMain.NT and its Sistema object, so the user sees and edits the active configuration. Grid
' updates are bracketed by BeginDataUpdate and EndDataUpdate on all three grids, on both the
' success path and the error path. When file saving is locked, the method first forces the
' database-storage flag and a save folder onto Sistema before showing them, so loading can change
' Sistema and create folders on disk. Failures are reported through the passed error object and a
' False return rather than by throwing.
Imports System.IO
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraVerticalGrid
Imports Newtonsoft.Json

Partial Class CEditorSettaggi
    Inherits System.Windows.Forms.UserControl
    Implements IOpzioni

    ''' <summary>
    ''' Returns True on success; on any exception it sets code "E329" with the exception message in
    ''' errore and returns False. errore is reset first, so an earlier failure does not carry over
    ''' into this result.
    ''' </summary>
    Public Function CaricaSettaggi(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ' Suspending updates on all three grids lets the many row assignments below be applied
            ' in one pass; each Begin is matched by an End at the end of the Try block and again
            ' in the Catch.
            VGridControl1.BeginDataUpdate()
            VGridControl2.BeginDataUpdate()
            VGridControl3.BeginDataUpdate()

            ' Uses Or rather than OrElse, so both operands are evaluated; row52 is shown only to
            ' administrators or super users, but its value is loaded either way.
            If (MMain.NT.Sistema.Amministratore Or MMain.NT.SuperU) Then
                row52.Visible = True
            Else
                row52.Visible = False
            End If
            row52.Properties.Value = MMain.NT.Sistema.TokenSync
            row.Properties.Value = MMain.NT.Sistema.RielaboraDatiCloud2
            row28.Properties.Value = MMain.NT.Sistema.SincronizzaSuSalva
            row36.Properties.Value = MMain.NT.ScaricaBeta
            row41.Properties.Value = MMain.NT.ScaricaAggiornamenti
            row37.Properties.Value = MMain.NT.Sistema.SincronizzaSuApertura
            row39.Properties.Value = MMain.NT.Sistema.SincronizzazioneAutomatica
            row40.Properties.Value = MMain.NT.Sistema.OreCompensazioneSincronizzazione
            ' When saving is locked, the global SalvaFileInDB value overrides the system's own
            ' value, and the two path rows become read-only.
            If MMain.NT.BloccaSalvataggioFile Then
                If MMain.NT.Sistema.SalvaFileInDB <> MMain.NT.SalvaFileInDB Then
                    MMain.NT.Sistema.SalvaFileInDB = MMain.NT.SalvaFileInDB
                End If
                If MMain.NT.Sistema.SalvaFileInDB Then
                    Dim ptf = ""
                    ' A configured standard folder that no longer exists falls back to "*", which
                    ' selects the database folder instead; this overwrites PercorsoFileStandard
                    ' itself, not just a local copy.
                    If MMain.NT.PercorsoFileStandard <> "*" Then
                        If System.IO.Directory.Exists(MMain.NT.PercorsoFileStandard) = False Then
                            MMain.NT.PercorsoFileStandard = "*"
                        End If
                    End If

                    ' Example: standard folder "D:\Files" and system name "ABC" give
                    ' "D:\Files\ABC". With "*", PercorsoDataBase is concatenated directly with the
                    ' name, and no separator is added here, unlike this branch.
                    If MMain.NT.PercorsoFileStandard <> "*" Then
                        If System.IO.Directory.Exists(MMain.NT.PercorsoFileStandard & "\" & MMain.NT.Sistema.NomeSistema) = False Then
                            System.IO.Directory.CreateDirectory(MMain.NT.PercorsoFileStandard & "\" & MMain.NT.Sistema.NomeSistema)
                        End If
                        ptf = MMain.NT.PercorsoFileStandard & "\" & MMain.NT.Sistema.NomeSistema
                    Else
                        If System.IO.Directory.Exists(MMain.NT.PercorsoDataBase & MMain.NT.Sistema.NomeSistema) = False Then
                            System.IO.Directory.CreateDirectory(MMain.NT.PercorsoDataBase & MMain.NT.Sistema.NomeSistema)
                        End If
                        ptf = MMain.NT.PercorsoDataBase & MMain.NT.Sistema.NomeSistema
                    End If
                    ' The computed folder replaces the stored save path only when the two differ.
                    If ptf <> MMain.NT.Sistema.PercorsoSalvataggioFile Then
                        MMain.NT.Sistema.PercorsoSalvataggioFile = ptf
                    End If
                End If
                row29.Enabled = False
                row30.Enabled = False
            Else
                row29.Enabled = True
                row30.Enabled = True
            End If

            ' A "PATHFILE" entry in this system's switch data also locks the path rows, even when
            ' saving is not blocked. This check runs after the Else above, so it can undo that
            ' re-enable. Passing Nothing to TryGetValue only tests whether the key is present.
            If MMain.NT.DatiSwitch.ContainsKey(MMain.NT.Sistema.NomeSistema) Then
                Dim jo1 = MMain.NT.DatiSwitch.Item(MMain.NT.Sistema.NomeSistema)
                If CType(jo1, Newtonsoft.Json.Linq.JObject).TryGetValue("PATHFILE", Nothing) Then
                    row29.Enabled = False
                    row30.Enabled = False
                End If
            End If
            row29.Properties.Value = MMain.NT.Sistema.SalvaFileInDB
            row30.Properties.Value = MMain.NT.Sistema.PercorsoSalvataggioFile
            row33.Properties.Value = MMain.NT.Sistema.ScaricaFileSubito
            row47.Properties.Value = MMain.NT.Sistema.CreaThumb
            row48.Properties.Value = MMain.NT.Sistema.DimensioneThumb

            row1.Properties.Value = MMain.NT.ColoreSfondo
            row2.Properties.Value = MMain.NT.ColoreSfondoFinestre
            row3.Properties.Value = MMain.NT.ColoreTestoCampo
            row4.Properties.Value = MMain.NT.ColoreSfondoCampo
            row5.Properties.Value = MMain.NT.ColoreTestoFocusCampo
            row6.Properties.Value = MMain.NT.ColoreFocusCampo
            row7.Properties.Value = MMain.NT.ColoreEtichettaCampo
            row8.Properties.Value = MMain.NT.ColoreBordoControllo
            row9.Properties.Value = MMain.NT.ColoreDisattivatoCampo
            row10.Properties.Value = MMain.NT.ColoreTestoColonna
            row11.Properties.Value = MMain.NT.ColoreSfondoColonna
            row12.Properties.Value = MMain.NT.ColoreFocusTestoRiga
            row13.Properties.Value = MMain.NT.ColoreFocusSfondoRiga
            row14.Properties.Value = MMain.NT.ColoreSelezioneTestoRiga
            row15.Properties.Value = MMain.NT.ColoreSelezioneSfondoRiga
            row16.Properties.Value = MMain.NT.ColoreTestoColonnaIND
            row17.Properties.Value = MMain.NT.ColoreColonnaIND
            row18.Properties.Value = MMain.NT.ColoreFiltro
            row19.Properties.Value = MMain.NT.ColoreSfondoMenu
            row20.Properties.Value = MMain.NT.ColoreVoceGruppo
            row21.Properties.Value = MMain.NT.ColoreVoceHover
            row22.Properties.Value = MMain.NT.ColoreVoceSelezionata
            row23.Properties.Value = MMain.NT.Sistema.CartellaBackup
            row25.Properties.Value = MMain.NT.Sistema.VediBenvenuto
            row43.Properties.Value = MMain.NT.Sistema.ChiaveAI
            row45.Properties.Value = MMain.NT.Sistema.ModelloAI
            row44.Properties.Value = MMain.NT.Sistema.UtentiAI
            row46.Properties.Value = MMain.NT.Sistema.ServiziAI

            row26.Properties.Value = MMain.NT.Proxy
            row27.Properties.Value = MMain.NT.PortaProxy

            ' TipoBackup values other than 0 or 1 leave row24 with its previous value; the labels
            ' come from the translation lookup TR.
            If MMain.NT.Sistema.TipoBackup = 0 Then
                row24.Properties.Value = MMain.NT.TR("NOTHINGBACKUP")
            ElseIf MMain.NT.Sistema.TipoBackup = 1 Then
                row24.Properties.Value = MMain.NT.TR("CLOSEPRBACKUP")
            End If

            ' The update-link row is shown only when MMain.LinkUpdate is non-empty.
            If MMain.LinkUpdate = "" Then
                row42.Visible = False
            Else
                row42.Visible = True
            End If

            row49.Properties.Value = MMain.NT.Sistema.TabellaTraduzioniDataBase

            row51.Properties.Value = MMain.NT.Sistema.CampoChiaveTraduzioniDataBase
            row50.Properties.Value = MMain.NT.Sistema.CampoSpecialeTraduzioniDataBase


            VGridControl1.EndDataUpdate()
            VGridControl2.EndDataUpdate()
            VGridControl3.EndDataUpdate()
        Catch ex As Exception
            ' Ending the updates here as well keeps the grids from staying suspended after a
            ' failure partway through loading.
            VGridControl1.EndDataUpdate()
            VGridControl2.EndDataUpdate()
            VGridControl3.EndDataUpdate()
            errore.CodiceErrore = "E329"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

End Class
