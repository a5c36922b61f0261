' Lists downloadable packages for the current program in a grid, refreshes that list from the
' server, and installs a selected package or every eligible one. The constructor builds the grid
' columns and calls CaricaDati, which reads the local so_my table, filters it by seed and adds a
' readable type column. Aggiorna rebuilds so_my from the server list, keeping each row's installed
' and updated flags, then reloads the grid. The update button, the popup menu and double-clicking
' a row all lead to ScaricaEInstallaPacchetto, which branches on the row's type. A type-9 row can
' call Aggiorna again once its sync has finished.
Imports DevExpress.XtraGrid.Columns
Imports MoonSharp.Interpreter
Imports System.IO
Imports DevExpress.XtraBars
Imports Newtonsoft.Json
Imports System.Net
Imports Ionic.Zip
Imports Newtonsoft.Json.Linq
Partial Friend Class CMyNios
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Rebuilds the grid's data table from so_my, keeping only released rows for this program,
    ''' ordered by TID. Rows of type 9, 8 and 4 are kept whatever their seed and have their seed
    ''' blanked for display. Every other row stays only if its seed equals the system seed.
    ''' </summary>
    Public Sub CaricaDati()
        Dim TAB = MMain.NT.Sistema.Tabella("SELECT * FROM so_my WHERE system='" & LCase(MMain.NomeProgramma) & "' AND released<>0 ORDER BY TID")
        Dim ciclo = True
        ' A row cannot be removed while For Each is enumerating the same collection, so each
        ' removal exits the For and the scan restarts from the top. The Do loop ends after a full
        ' pass that removes nothing.
        Do While (ciclo)
            ciclo = False
            For Each Riga As DataRow In TAB.Rows
                If Riga("type") <> 9 And Riga("type") <> 8 And Riga("type") <> 4 Then
                    If Riga("seed") <> MMain.NT.Sistema.Seme Then
                        TAB.Rows.Remove(Riga)
                        ciclo = True
                        Exit For
                    End If
                Else
                    Riga("seed") = ""
                End If
            Next
        Loop

        ' Extra string column holding the type's display text. The "ttype" grid column created in
        ' the constructor binds to it.
        Dim dc As New DataColumn

        dc.ColumnName = "ttype"
        dc.DataType = System.Type.GetType("System.String")
        TAB.Columns.Add(dc)

        For Each Riga As DataRow In TAB.Rows
            ' Rows marked as deleted cannot be written to, so they are skipped.
            If Riga.RowState <> DataRowState.Deleted Then
                Riga("ttype") = MMain.DB.TipiMyNios(Riga("type"))
            End If
        Next

        Me.CTabella1.TabellaDati = TAB
    End Sub

    ''' <summary>
    ''' Locks the grid against filtering, sorting and column moving, and disables multiple
    ''' selection. It then adds the columns, loads the data and applies colours and translated
    ''' captions.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        Me.CTabella1.VisualizzaBottoni = False
        Me.CTabella1.SelezioneMultipla = False
        Me.CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
        Me.CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
        Me.CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False

        'CREA COLONNA
        Dim Colonna As GridColumn

        'AGGIUNGI NUOVE COLONNE COME SOPRA
        Colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, Me.CTabella1.VistaGriglia, Me.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "product_code", MMain.NT.TR("CODE"), 100, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), False, MMain.Errore, False)
        ' If any column fails, the error is shown and the constructor returns at once, so the
        ' later columns, the data load and the captions are all skipped.
        If IsNothing(Colonna) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore) : Exit Sub
        Colonna.OptionsColumn.FixedWidth = True

        'AGGIUNGI NUOVE COLONNE COME SOPRA
        Colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, Me.CTabella1.VistaGriglia, Me.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "seed", MMain.NT.TR("SEED"), 100, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), False, MMain.Errore, False)
        If IsNothing(Colonna) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore) : Exit Sub
        Colonna.OptionsColumn.FixedWidth = True

        'AGGIUNGI NUOVE COLONNE COME SOPRA
        Colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, Me.CTabella1.VistaGriglia, Me.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "name", MMain.NT.TR("DESCRIPTION"), 100, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), False, MMain.Errore, False)
        If IsNothing(Colonna) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore) : Exit Sub

        'AGGIUNGI NUOVE COLONNE COME SOPRA
        Colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, Me.CTabella1.VistaGriglia, Me.CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "installed", MMain.NT.TR("INSTALLED"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), False, MMain.Errore, False)
        If IsNothing(Colonna) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore) : Exit Sub
        Colonna.OptionsColumn.FixedWidth = True

        'AGGIUNGI NUOVE COLONNE COME SOPRA
        Colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, Me.CTabella1.VistaGriglia, Me.CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "updated", MMain.NT.TR("UPDATING"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), False, MMain.Errore, False)
        If IsNothing(Colonna) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore) : Exit Sub
        Colonna.OptionsColumn.FixedWidth = True

        'AGGIUNGI NUOVE COLONNE COME SOPRA
        Colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, Me.CTabella1.VistaGriglia, Me.CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "used", MMain.NT.TR("USED"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), False, MMain.Errore, False)
        If IsNothing(Colonna) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore) : Exit Sub
        Colonna.OptionsColumn.FixedWidth = True
        ' The "used" column is created but hidden. ScaricaEInstallaPacchetto still reads it from
        ' the row.
        Colonna.Visible = False

        'AGGIUNGI NUOVE COLONNE COME SOPRA
        Colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, Me.CTabella1.VistaGriglia, Me.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "ttype", MMain.NT.TR("MYNIOSTYPE"), 200, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), False, MMain.Errore, False)
        If IsNothing(Colonna) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore) : Exit Sub
        Colonna.OptionsColumn.FixedWidth = True

        ' Must run after the columns exist, because it fills the "ttype" field that the last
        ' column binds to.
        CaricaDati()

        Me.TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo
        Me.Panel1.BackColor = MMain.NT.ColoreSfondo
        Me.CTabella1.BackColor = MMain.NT.ColoreSfondo
        Me.TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo

        Me.SimpleButton2.Text = MMain.NT.TR("UPDATE")
        Me.SimpleButton1.Text = MMain.NT.TR("ACTIONS")
        Me.Label1.Text = MMain.NT.TR("MYSECTION")

    End Sub

    Public Property PaginaTAB As DevExpress.XtraTab.XtraTabPage = Nothing

    ''' <summary>
    ''' Replaces so_my with the server's package list for the current account, then reloads the
    ''' grid. Local installed and updated flags survive only for packages whose tid has not changed.
    ''' </summary>
    Public Sub Aggiorna()
        Try

            MMain.FM(MMain.NT.TR("MYSECTION"), MMain.NT.TR("DOWNLOADMYNIOS")) = True
            Dim Dati = New CSincro().RecuperMyNios(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), MMain.Errore)
            MMain.FM("", "") = False
            If IsNothing(Dati) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore) : Exit Sub
            ' A reply without a "packages" key leaves so_my and the grid untouched.
            If Not Dati.ContainsKey("packages") Then Exit Sub

            ' Snapshot of the current grid rows keyed by gguid, taken before so_my is emptied,
            ' because those flags are otherwise lost. A duplicate gguid would make Add throw and
            ' end in the Catch before anything is deleted.
            Dim dcok As New Dictionary(Of String, Dictionary(Of String, Object))
            Dim tabact = Me.CTabella1.TabellaDati
            For Each Riga As DataRow In tabact.Rows
                Dim dr = New Dictionary(Of String, Object)
                dr.Add("gguid", Riga("gguid"))
                dr.Add("tid", Riga("tid"))
                dr.Add("installed", Riga("installed"))
                dr.Add("updated", Riga("updated"))
                dcok.Add(Riga("gguid"), dr)
            Next

            ' The whole table is cleared and rebuilt below. If an INSERT fails later, its error is
            ' shown and the loop moves on, so those packages are simply absent until the next
            ' refresh.
            If Not MMain.NT.Sistema.EseguiSQL("DELETE FROM so_my", MMain.Errore, "305", False) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore) : Exit Sub

            Dim packs As JArray = Dati("packages")

            ' Running position written into the ind column. It advances only for packages that are
            ' inserted, so skipped packages leave no gaps.
            Dim ct = 0
            Dim agg = False

            For Each Pack As JObject In packs
                agg = True
                ' Packages of type 8 or 9 already flagged as used on the server are not stored at
                ' all.
                If CInt(Pack("type")) = 8 Or CInt(Pack("type")) = 9 Then
                    If CBool(Pack("used")) = True Then
                        agg = False
                    End If
                End If
                If agg Then

                    If dcok.ContainsKey(Pack("gguid").ToString) Then
                        ' A different server tid marks a new release of a known package. The
                        ' package is then flagged as not installed and updated, for example local
                        ' tid 10 against server tid 12. An unchanged tid copies the previous
                        ' flags.
                        If Pack("tid").ToObject(Of Double) <> dcok.Item(Pack("gguid").ToString)("tid") Then ' È cambiato il tid (che è diverso dal seme)
                            'aggiorna
                            Pack.Add("installed", False)
                            Pack.Add("updated", True)
                        Else
                            Pack.Add("installed", CBool(dcok.Item(Pack("gguid").ToString)("installed")))
                            Pack.Add("updated", CBool(dcok.Item(Pack("gguid").ToString)("updated")))
                        End If
                    Else
                        ' Packages unknown locally start with both flags off.
                        Pack.Add("installed", False)
                        Pack.Add("updated", False)
                    End If


                    Dim SQL = "INSERT INTO so_my ("
                    SQL &= "gguid,"
                    SQL &= "tid,"
                    SQL &= "eli,"
                    SQL &= "arc,"
                    SQL &= "ut,"
                    SQL &= "uta,"
                    SQL &= "exp,"
                    SQL &= "gguidp,"
                    SQL &= "ind,"
                    SQL &= "[url],"
                    SQL &= "[name],"
                    SQL &= "[seed],"
                    SQL &= "[released],"
                    SQL &= "[system],"
                    SQL &= "[product_code],"
                    SQL &= "[installed],"
                    SQL &= "[updated],"
                    SQL &= "[type],"
                    SQL &= "[used],"
                    SQL &= "tap,"
                    SQL &= "dsp,"
                    SQL &= "dsc,"
                    SQL &= "dsq1,"
                    SQL &= "dsq2,"
                    SQL &= "utc,"
                    SQL &= "tidc,"
                    SQL = Mid(SQL, 1, Len(SQL) - 1) & ")"


                    ' There are 26 values in the same order as the 26 columns. The eli, arc and
                    ' dsq1/dsq2 columns get 0; the exp, gguidp, tap, dsp and dsc columns get empty
                    ' text; ut and utc get the current user name; and tidc gets NTID. Text values
                    ' pass through CONVAP and booleans through CONVBO.
                    SQL &= " VALUES('" & MMain.NT.CONVAP(Pack("gguid").ToString) & "',"
                    SQL &= Pack("tid").ToString & ","
                    SQL &= "0,"
                    SQL &= "0,"
                    SQL &= "'" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "',"
                    SQL &= "'" & MMain.NT.Sistema.IDUtente & "',"
                    SQL &= "'',"
                    SQL &= "'',"
                    SQL &= ct.ToString & ","
                    ct += 1

                    SQL &= "'" & MMain.NT.CONVAP(Pack("url").ToString) & "',"
                    SQL &= "'" & MMain.NT.CONVAP(Pack("name").ToString) & "',"
                    SQL &= "'" & MMain.NT.CONVAP(Pack("seed").ToString) & "',"
                    SQL &= MMain.NT.CONVBO(CBool(Pack("released"))) & ","
                    SQL &= "'" & MMain.NT.CONVAP(Pack("system").ToString) & "',"
                    SQL &= "'" & MMain.NT.CONVAP(Pack("product_code").ToString) & "',"
                    SQL &= MMain.NT.CONVBO(CBool(Pack("installed"))) & ","
                    SQL &= MMain.NT.CONVBO(CBool(Pack("updated"))) & ","
                    SQL &= CStr(CInt(Pack("type"))) & ","
                    SQL &= MMain.NT.CONVBO(CBool(Pack("used"))) & ","
                    SQL &= "'',"
                    SQL &= "'',"
                    SQL &= "'',"
                    SQL &= "0,"
                    SQL &= "0,"
                    SQL &= "'" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "',"
                    SQL &= MMain.NT.NTID & ","
                    SQL = Mid(SQL, 1, Len(SQL) - 1) & ")"

                    If Not MMain.NT.Sistema.EseguiSQL(SQL, MMain.Errore, "308", False) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If
            Next

            ' Reloads the grid from the rebuilt table, applying the seed filter again.
            CaricaDati()

        Catch Ex As Exception
            MMain.FM.VisualizzaErrore(Ex.Message)
        End Try
        ' Reached after the Catch as well, but not after the early Exit Sub returns inside the
        ' Try.
        MMain.FM.VisualizzaConferma(MMain.NT.TR("LISTMYNIOSUPDATED"))
    End Sub

    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        Aggiorna()
    End Sub

    ''' <summary>
    ''' Rebuilds the shared popup menu with two entries whose tag arrays ("INSTALLASEL",
    ''' "INSTALLATUT") are read by PremoBottonePOP. The menu opens just below the button, 5 pixels
    ''' under its bottom edge.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click

        MMain.FM.ResettaPopMenu()

        AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("INSTALLUPDATEMYNIOS"), {"INSTALLASEL"}, My.Resources.Resources.inbox32, True).ItemClick, AddressOf PremoBottonePOP
        AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("INSTALLALLMYNIOS"), {"INSTALLATUT"}, My.Resources.Resources.inbox32, True).ItemClick, AddressOf PremoBottonePOP

        If MMain.FM.BottoniMenuPop.Count > 0 Then
            MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
            Dim puntoRichiamo = SimpleButton1.PointToScreen(New Point(0, SimpleButton1.Height + 5))
            MMain.FM.PM.ShowPopup(puntoRichiamo)
        End If

    End Sub


    ''' <summary>
    ''' Installs one package row according to its type and returns True on success. It also returns
    ''' True when the user declines an addon or program-file install, when the type matches no case,
    ''' and when a type-6, 4 or 5 key is already present. On False, an empty CodiceErrore means the
    ''' caller should show nothing, as on the cancel and already-used paths. Any exception becomes
    ''' error E337 with the exception message.
    ''' </summary>
    Public Function ScaricaEInstallaPacchetto(Sincro As CSincro, Riga As DataRow, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ' Callers may pass Nothing. Only the type-9 and key cases use this instance; the addon
            ' case below uses its own CSincro.
            If IsNothing(Sincro) Then Sincro = New CSincro
            Dim client As New WebClient()
            Select Case Riga("type")
                ' Type 9 switches the local system to cloud mode under the current account, then
                ' runs a full sync. Options are read as JSON from the row's URL.
                Case 9

                    ' The URL is opened before the installed check, so an unreachable URL raises
                    ' an exception even for a row that is already installed.
                    Dim reader As New StreamReader(client.OpenRead(CStr(Riga("url"))))
                    If Riga("installed") = 1 Then
                        Return True
                    End If

                    If MMain.NT.Sistema.Cloud Then
                        errore.CodiceErrore = "E000"
                        errore.MessaggioErrore = MMain.NT.TR("DBALREADYCLOUD")
                        Return False
                    End If


                    Dim Opzioni = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(reader.ReadToEnd)

                    ' Answering No returns False with an empty error code, which callers treat as
                    ' a silent cancel.
                    If MMain.NT.CBOX(MMain.NT.TR("CONVERTCLOUDQUEST"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                        errore.CodiceErrore = ""
                        Return False
                    End If

                    ' A non-empty "matricola" option must equal the current system name, otherwise
                    ' the install stops with E335 and shows a dialog naming the option's label.
                    If Opzioni("matricola").ToString <> "" Then
                        If MMain.NT.Sistema.NomeSistema <> Opzioni("matricola").ToString Then
                            errore.CodiceErrore = "E335"
                            errore.MessaggioErrore = MMain.NT.TR("INCOMPATIBILELIC") & "(" & Opzioni("label").ToString & ")"
                            MMain.NT.CBOX(errore.MessaggioErrore, FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
                            Return False
                        End If
                    End If

                    MMain.FM(MMain.NT.TR("SYNC"), MMain.NT.TR("SYNCPROGRESS")) = True

                    ' The package is marked as used on the server before any local change. If that
                    ' call fails, nothing local has been altered yet.
                    If Not Sincro.MarcaPacchettoMyNiosUsato(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), Riga("gguid"), errore) Then Return False

                    MMain.NT.Sistema.Cloud = True

                    MMain.NT.Sistema.NomeUtente = MMain.NT.AccountMCP(MMain.NT.AccountAttuale).NomeAccount
                    MMain.NT.Sistema.PassWordUtente = MMain.NT.ConvertiPassWordPHP(MMain.NT.AccountMCP(MMain.NT.AccountAttuale).PasswordAccount)
                    MMain.NT.Sistema.UtenteDefault = MMain.NT.Sistema.NomeUtente

                    MMain.NT.Sistema.IDUtente = MMain.NT.AccountMCP(MMain.NT.AccountAttuale).IdAccount


                    MMain.NT.Sistema.NomeSistema = Opzioni("cloud_db_name").ToString
                    MMain.NT.Sistema.Etichetta = Opzioni("cloud_db_label").ToString()
                    MMain.NT.Sistema.TaglioCloud = LCase(Opzioni("cloud_db_size").ToString)
                    MMain.NT.Sistema.TID = 0
                    MMain.NT.Sistema.ScadenzaTid = Opzioni("scadenza_tid")

                    MMain.NT.ControllaChiavi(MMain.NT.Sistema)

                    Dim elencoP = MMain.NT.Sistema.ElencoTabelle
                    Dim chiaviP = New List(Of String)(elencoP.Keys)

                    Dim u = ""
                    Dim tr = False

                    ' For every table in ElencoTabelle, any "0" entry in the pipe-separated uta
                    ' field is replaced by the account id. With IDUtente 12, "0|5" becomes "12|5|"
                    ' and then "12|5" once the final pipe is cut. Only rows that contained a "0"
                    ' are rewritten, and each gets tid set to NTID.
                    For Each Prefisso In chiaviP
                        Dim tabp = MMain.NT.Sistema.Tabella("SELECT gguid,uta FROM " & Prefisso)
                        For Each riga2 As DataRow In tabp.Rows
                            tr = False
                            u = MMain.NT.CheckStringDBNull(riga2("uta"))
                            Dim vus() = Split(u, "|")
                            u = ""
                            For Each us In vus
                                If us = "0" Then
                                    tr = True
                                    us = MMain.NT.Sistema.IDUtente.ToString
                                End If
                                u &= us & "|"
                            Next
                            If tr Then
                                u = Mid(u, 1, Len(u) - 1)
                                If Not MMain.NT.Sistema.EseguiSQL("UPDATE " & Prefisso & " SET uta='" & u & "',tid=" & MMain.NT.NTID & " WHERE gguid='" & MMain.NT.CONVAP(riga2("gguid").ToString) & "'", errore, "306", False) Then MMain.FM("", "") = False : Return False
                            End If
                        Next
                    Next

                    If Not MMain.NT.Sistema.SalvaSettaggiSO(errore) Then MMain.FM("", "") = False : Return False
                    If Not MMain.NT.SalvaSettaggiMCP(MMain.NT.AccountMCP, MMain.NT.CNMCP, errore) Then MMain.FM("", "") = False : Return False

                    ' Every counter not flagged as deleted is uploaded with its server tid, value,
                    ' mask and label before the sync. Nothing is sent when there are none.
                    Dim TabContatori = MMain.NT.Sistema.Tabella("SELECT * FROM so_counters WHERE eli=0")
                    Dim ListaContaori As New List(Of Object)
                    For Each RigaC As DataRow In TabContatori.Rows
                        Dim DatiC As New Dictionary(Of String, Object)
                        DatiC.Add("gguid", RigaC("gguid").ToString)
                        DatiC.Add("tid", RigaC("tidserver"))
                        DatiC.Add("countervalue", RigaC("countervalue"))
                        DatiC.Add("countermask", RigaC("countermask"))
                        DatiC.Add("counterlabel", RigaC("counterlabel"))
                        ListaContaori.Add(DatiC)
                    Next

                    If ListaContaori.Count > 0 Then
                        If Not Sincro.InviaContatori(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), MMain.NT.Sistema, ListaContaori, errore) Then MMain.FM("", "") = False : Return False
                    End If

                    If Not Sincro.Sincronizza(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), MMain.NT.Sistema, errore, 0, MMain.FM.NavButton2, MMain.FM.TileNavPane1, False) Then MMain.FM("", "") = False : Return False

                    MMain.FM("", "") = False

                    If Not MMain.NT.Sistema.SalvaSettaggiSO(errore) Then MMain.FM("", "") = False : Return False
                    If Not MMain.NT.SalvaSettaggiMCP(MMain.NT.AccountMCP, MMain.NT.CNMCP, errore) Then MMain.FM("", "") = False : Return False

                    MMain.FM.AggiornaTitoloForm()

                    Dim aggm = False
                    Dim aggr = False

                    Dim lpc = New List(Of String)

                    ' Sorts the tables touched by the sync. A change to so_forms requires a full
                    ' menu rebuild. Any so_ table triggers a reload of the options and report
                    ' pages. Other table names are collected once each into lpc.
                    For Each lg As List(Of String) In Sincro.ListaAggiornamentiDati
                        If lg(0) = "so_forms" Then aggm = True
                        If Mid(lg(0), 1, 3) = "so_" Then
                            aggr = True
                        Else
                            If Not lpc.Contains(lg(0)) Then lpc.Add(lg(0))
                        End If
                    Next

                    For Each lg As List(Of String) In Sincro.ListaNuoviDati
                        If lg(0) = "so_forms" Then aggm = True
                        If Mid(lg(0), 1, 3) = "so_" Then
                            aggr = True
                        Else
                            If Not lpc.Contains(lg(0)) Then lpc.Add(lg(0))
                        End If
                    Next

                    For Each lg As List(Of String) In Sincro.ListaEliminatiDati
                        If lg(0) = "so_forms" Then aggm = True
                        If Mid(lg(0), 1, 3) = "so_" Then
                            aggr = True
                        Else
                            If Not lpc.Contains(lg(0)) Then lpc.Add(lg(0))
                        End If
                    Next

                    ' A menu rebuild makes the per-table refreshes unnecessary, so lpc is used
                    ' only when so_forms was not touched.
                    If aggm Then
                        If Not MMain.FM.GeneraMenu(True, errore) Then Return False
                    Else
                        For Each lg As String In lpc
                            MMain.FM.ForzaAggiornaAnagrafica(lg, errore)
                        Next
                    End If

                    If aggr Then
                        If Not IsNothing(MMain.FM.PaginaOpzioni) Then
                            MMain.FM.PaginaOpzioni.CaricaOpzioni(errore)
                        End If

                        If Not IsNothing(MMain.FM.PaginaReport) Then
                            MMain.FM.PaginaReport.CaricaReport(errore)
                        End If
                    End If

                    ' Rebuilds the package list so the row just used reflects the server's state.
                    Aggiorna()

                    ' The confirmation text has its *U* placeholder replaced by the account name.
                    MMain.NT.CBOX(Replace(MMain.NT.TR("CONFIRMCONVERTCLOUD"), "*U*", MMain.NT.AccountMCP(MMain.NT.AccountAttuale).NomeAccount), FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Info, "OK")

                ' Addons and portions: the zip is downloaded to the temp update folder, unpacked
                ' into the temp folder, checked through estrazione.txt and installed into the
                ' current system.
                Case 1, 7 'addons/porzioni  da mynios

                    ' Declining returns True, so callers treat it as done without an error.
                    If MMain.NT.CBOX(MMain.NT.TR("INSTALLADDON"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Return True

                    ' Any earlier pack.zenrerex is deleted first so DownloadFile writes a fresh
                    ' copy.
                    If File.Exists(MMain.NT.PercorsoTempUpdate & "pack.zenrerex") Then
                        File.Delete(MMain.NT.PercorsoTempUpdate & "pack.zenrerex")
                    End If
                    MMain.FM(MMain.NT.TR("ADDCOMPONENTS"), MMain.NT.TR("DOWNLOADADDONS")) = True
                    Try
                        Dim client4 As New WebClient()
                        client4.DownloadFile(Riga("url"), MMain.NT.PercorsoTempUpdate & "pack.zenrerex")
                    Catch ex As Exception
                        MMain.FM("", "") = False
                        Return False
                    End Try

                    Dim dati2 = New Dictionary(Of String, Object)
                    ' The temp folder is emptied before extraction so files from an earlier
                    ' package cannot be read as part of this one.
                    MMain.NT.SvuotaTEMP()
                    Using zip1 As ZipFile = ZipFile.Read(MMain.NT.PercorsoTempUpdate & "pack.zenrerex")
                        zip1.ExtractAll(MMain.NT.PercorsoTemp)
                    End Using

                    dati2 = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(File.ReadAllText(MMain.NT.PercorsoTemp & "estrazione.txt"))

                    ' The extracted data must pass ControllaSuperSeme before anything is
                    ' installed.
                    If Not MMain.NT.ControllaSuperSeme(dati2, errore) Then MMain.FM("", "") = False : Return False


                    Dim ssincroMY = New CSincro
                    If Not ssincroMY.InstallaPacchetto(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), MMain.NT.Sistema, True, dati2, False, True, False, False, errore, MMain.FM.NavButton2, MMain.FM.TileNavPane1, True) Then MMain.FM("", "") = False : Return False
                    ' When the install produced a reverse package, it is saved as a rewind point
                    ' labelled with the package name.
                    If ssincroMY.AntiPacchettoCreato Then
                        MMain.NT.SalvaPacchettoRewind(MMain.NT.Sistema, ssincroMY.AntiPacchetto, MMain.NT.TR("PACKAGE") & " (" & Riga("name") & ")", errore)
                    End If

                    If Not ssincroMY.CambiaCampiValuta(MMain.NT.Sistema, errore) Then MMain.FM("", "") = False : Return False
                    If Not MMain.NT.Sistema.SalvaSettaggi(errore) Then MMain.FM("", "") = False : Return False
                    If Not MMain.NT.Sistema.SalvaSettaggiSO(errore) Then MMain.FM("", "") = False : Return False

                    If Not MMain.NT.Sistema.ProcedureInizio(MMain.NT.SuperU, errore) Then MMain.FM("", "") = False : Return False
                    ' The cached table list is cleared and reloaded, then the menu is rebuilt, so
                    ' tables added by the package become visible.
                    MMain.DB.ElencoTabelleDB.Clear()
                    MMain.DB.CaricaTabelleBase(MMain.NT.Sistema, errore)
                    MMain.FM.GeneraMenu(True, errore)
                    MMain.FM.VisualizzaConferma(MMain.NT.TR("ADDONSUCCESFULINSTALL"))
                    MMain.FM("", "") = False


                ' Program files: the file at the URL is saved into the program folder under the
                ' last segment of the URL, so "a/b/c.dll" is saved as "c.dll". Any existing file
                ' with that name is replaced.
                Case 2, 3, 10 'porta exe, licenza exe, updater

                    If MMain.NT.CBOX(MMain.NT.TR("INSTALLADDON"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Return True

                    ' Unless the user is SuperU, open cards block this install. No error code is
                    ' set, only the message.
                    If IsNothing(MMain.FM.MenuAperti) = False And Not MMain.NT.SuperU Then
                        errore.MessaggioErrore = MMain.NT.TR("CLOSECARDFOROPTIONS")
                        Return False
                    End If

                    Dim sp = Split(Riga("url"), "/")
                    Dim infile = sp(sp.Count - 1)

                    If File.Exists(MMain.NT.PercorsoProgramma & infile) Then
                        File.Delete(MMain.NT.PercorsoProgramma & infile)
                    End If
                    MMain.FM(MMain.NT.TR("ADDCOMPONENTS"), MMain.NT.TR("DOWNLOADADDONS")) = True
                    Try
                        Dim client5 As New WebClient()
                        client5.DownloadFile(Riga("url"), MMain.NT.PercorsoProgramma & infile)
                    Catch ex As Exception
                        MMain.FM("", "") = False
                        Return False
                    End Try

                    If Not MMain.NT.Sistema.SalvaSettaggi(errore) Then MMain.FM("", "") = False : Return False
                    If Not MMain.NT.Sistema.SalvaSettaggiSO(errore) Then MMain.FM("", "") = False : Return False

                    If Not MMain.NT.Sistema.ProcedureInizio(MMain.NT.SuperU, errore) Then MMain.FM("", "") = False : Return False
                    MMain.DB.ElencoTabelleDB.Clear()
                    MMain.FM.GeneraMenu(True, errore)
                    MMain.FM.VisualizzaConferma(MMain.NT.TR("ADDONSUCCESFULINSTALL"))
                    MMain.FM("", "") = False

                ' Key packages: the JSON at the URL supplies a KEY that is added to PortaChiavi
                ' for this PC's serial. For types 8 and 4 the package is also marked as used on
                ' the server and in so_my.
                Case 6, 8, 4, 5


                    Dim reader As New StreamReader(client.OpenRead(CStr(Riga("url"))))

                    ' Rows already used are skipped silently through the empty error code.
                    If Riga("used") = 1 Then
                        errore.CodiceErrore = ""
                        Return False
                    End If

                    Dim Opzioni = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(reader.ReadToEnd)

                    Dim gia As Boolean = False
                    ' Counts as already present only when an entry matches both the key and this
                    ' PC's serial. The same key on another PC does not count.
                    For Each licc As JObject In MMain.NT.Sistema.PortaChiavi
                        If licc("CH").ToString = Opzioni("KEY").ToString And licc("PC").ToString = MMain.NT.SerialePC Then
                            gia = True
                            Exit For
                        End If
                    Next

                    ' Only type 8 treats an existing key as an error. Types 6, 4 and 5 then return
                    ' True without changing anything.
                    If gia And Riga("type") = 8 Then
                        errore.CodiceErrore = "E000"
                        errore.MessaggioErrore = MMain.NT.TR("LICENSEALREADYINSTALL")
                        Return False
                    End If

                    If Riga("type") = 8 Then
                        If MMain.NT.CBOX(MMain.NT.TR("QUESTINSTALLLICENSE"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                            errore.CodiceErrore = ""
                            Return False
                        End If
                    End If

                    If Not gia Then
                        If Riga("type") = 8 Or Riga("type") = 4 Then
                            If Not Sincro.MarcaPacchettoMyNiosUsato(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), Riga("gguid"), errore) Then Return False
                        End If

                        Dim hyy = New JObject
                        hyy.Add("PC", MMain.NT.SerialePC)
                        hyy.Add("CH", Opzioni("KEY").ToString)
                        MMain.NT.Sistema.PortaChiavi.Add(hyy)

                        ' The key is saved in the system settings before the keys are checked
                        ' again and the account settings are saved.
                        If Not MMain.NT.Sistema.SalvaSettaggiSO(errore) Then Return False

                        MMain.NT.ControllaChiavi(MMain.NT.Sistema)

                        If Not MMain.NT.SalvaSettaggiMCP(MMain.NT.AccountMCP, MMain.NT.CNMCP, errore) Then Return False

                        If Riga("type") = 8 Or Riga("type") = 4 Then
                            Dim sql = "UPDATE so_my SET installed=1,updated=0,[used]=1 WHERE gguid='" & MMain.NT.CONVAP(Riga("gguid").ToString) & "'"
                            If Not MMain.NT.Sistema.EseguiSQL(sql, errore, "307", False) Then Return False
                            ' The in-memory row is updated inside BeginDataUpdate/EndDataUpdate so
                            ' the grid repaints once and matches the table without a reload.
                            Me.CTabella1.VistaGriglia.BeginDataUpdate()
                            Riga("used") = 1
                            Riga("installed") = 1
                            Me.CTabella1.VistaGriglia.EndDataUpdate()
                        End If

                        MMain.NT.ControllaChiavi(MMain.NT.Sistema)

                    End If
            End Select

            Return True

        Catch ex As Exception
            errore.CodiceErrore = "E337"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Installs the grid's focused row after checking that no cards are open, the row is not
    ''' already installed and the row is eligible. Success ends with a title refresh, a menu rebuild
    ''' and a confirmation.
    ''' </summary>
    Public Sub InstallaPacchetto()
        Try
            If IsNothing(MMain.FM.MenuAperti) = False Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("CLOSEALLCARDFORINSMYNIOS"))
                Exit Sub
            End If

            Dim Sincro = New CSincro

            Dim ric As Boolean = False

            Dim tabact = Me.CTabella1.TabellaDati

            Dim Riga = Me.CTabella1.VistaGriglia.GetDataRow(Me.CTabella1.VistaGriglia.FocusedRowHandle)

            If IsNothing(Riga) Then Exit Sub

            ' The installed field holds 1 for installed rows, as written by the UPDATE in
            ' ScaricaEInstallaPacchetto.
            If Riga("installed") = 1 Then
                MMain.FM.VisualizzaWarning(MMain.NT.TR("PACKALREADYINSTAL"))
                Exit Sub
            End If

            ' ok ends up False, meaning install, when the seed matches the system seed or the type
            ' is 9, 8 or 4. Any other row is refused with INCOMPATIBLESEED.
            Dim ok As Boolean = True
            If Riga("seed") = MMain.NT.Sistema.Seme Then ok = False
            If Riga("type") = 9 Or Riga("type") = 8 Or Riga("type") = 4 Then ok = False

            If Not ok Then

                If Not ScaricaEInstallaPacchetto(Sincro, Riga, MMain.Errore) Then
                    ' Only errors that carry a code are shown. Cancellations and skipped rows end
                    ' quietly.
                    If MMain.Errore.CodiceErrore <> "" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    End If
                    Exit Sub
                End If
                ric = True
            Else
                MMain.FM.VisualizzaErrore(MMain.NT.TR("INCOMPATIBLESEED"))
                Exit Sub
            End If

            If ric Then
                MMain.FM.AggiornaTitoloForm()
                If Not MMain.FM.GeneraMenu(True, MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

            End If
            If Not ok Then
                MMain.FM.VisualizzaConferma(MMain.NT.TR("PACKMYNIOSINSTALLCOR"))

            Else
                MMain.FM.VisualizzaWarning(MMain.NT.TR("ERRORINSTALSEED"))
            End If

        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Handles both popup entries through the first element of the item's tag array.
    ''' </summary>
    Public Sub PremoBottonePOP(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)

        Select Case e.Item.Tag(0)
            Case "INSTALLATUT"
                ' Installing everything requires all cards to be closed first, as with a single
                ' install.
                If IsNothing(MMain.FM.MenuAperti) = False Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("CLOSEALLCARDFORINSMYNIOS"))
                    Exit Sub
                End If

                Dim Sincro = New CSincro

                Dim ric As Boolean = False
                Dim ok As Boolean = False

                Dim tabact = Me.CTabella1.TabellaDati
                ' Each row goes through the same eligibility test as a single install, and
                ' ineligible rows are passed over. tabact keeps the table reference taken before
                ' the loop, even if a type-9 install runs Aggiorna and reloads the grid.
                For Each Riga As DataRow In tabact.Rows
                    ok = True
                    If Riga("seed") = MMain.NT.Sistema.Seme Then ok = False
                    If Riga("type") = 9 Or Riga("type") = 8 Or Riga("type") = 4 Then ok = False

                    If Not ok Then
                        If Not ScaricaEInstallaPacchetto(Sincro, Riga, MMain.Errore) Then
                            ' Rows that fail with an empty error code are skipped and the loop
                            ' continues. An error with a code stops the whole batch after showing
                            ' it.
                            If MMain.Errore.CodiceErrore = "" Then Continue For
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        End If
                        ric = True
                    Else
                        ok = True
                    End If
                Next

                ' The title and menu are refreshed only if at least one row returned True.
                If ric Then

                    MMain.FM.AggiornaTitoloForm()

                    If Not MMain.FM.GeneraMenu(True, MMain.Errore) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                End If

                ' ok holds the result of the last row checked, so the final message depends on
                ' that row only: confirmation if it was eligible, the seed warning otherwise.
                If Not ok Then
                    MMain.FM.VisualizzaConferma(MMain.NT.TR("PACKMYNIOSINSTALLCOR"))

                Else
                    MMain.FM.VisualizzaWarning(MMain.NT.TR("ERRORINSTALSEED"))
                End If
            Case "INSTALLASEL"
                InstallaPacchetto()
        End Select


    End Sub


    ''' <summary>
    ''' Double-clicking a row installs it exactly as the INSTALLASEL menu entry does.
    ''' </summary>
    Private Sub CTabella1_DoppioClickRiga(Sender As CTabella, Riga As DataRow) Handles CTabella1.DoppioClickRiga
        InstallaPacchetto()
    End Sub

End Class
