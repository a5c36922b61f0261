' Lists the rows of the so_scripts table in the grid CTabella1 and lets the user add, edit,
' remove, export and save them. CaricaScript builds the grid columns and loads rows with eli=0
' ordered by ind, adding display-only columns. The Aggiungi button opens a pop-up menu; each item
' carries a category and a TipoScript, which PremoBottonePOP reads to choose a target, reject
' duplicates and call AggiungiNuovaRigaTabella. Rows whose NN column is True make MODATT report
' pending changes and are written by SalvaRiga, which also updates NT.Sistema.ElencoScript and
' IndiceScript. Salva runs SalvaRiga on every row, then deletes the gguids collected in
' RigheEliminate.
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils.Menu
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Docking2010
Imports Zenrerex.CPocketSell
Imports Zenrerex.CPocketSell.TipoScript

Partial Class CEditorScript
    Implements IOpzioni

    ''' <summary>
    ''' Scans every row and returns True as soon as one has NN True. NN is set by
    ''' AggiungiNuovaRigaTabella and by the insert branch of SalvaRiga, and SalvaRiga clears it
    ''' after a successful UPDATE.
    ''' </summary>
    Public ReadOnly Property MODATT As Boolean Implements IOpzioni.MODATT
        Get
            For Each r As DataRow In CTabella1.TabellaDati.Rows
                If r("NN") = True Then
                    Return True
                End If
            Next
            ' The control's own MODATT is checked only when no row is flagged. Salva sets it back
            ' to False after a complete save.
            If CTabella1.MODATT = True Then Return True

            Return False
        End Get
    End Property


    ''' <summary>
    ''' While False, CaricaScript returns at once. It becomes False only at the end of a successful
    ''' load, so a failed load is retried on the next call. Being Public, it can be set back to True
    ''' from outside to force a reload.
    ''' </summary>
    Public PrimoCaricamento As Boolean = True
    ''' <summary>
    ''' Holds the gguids of rows removed with the ELIMINA button. Salva deletes them from so_scripts
    ''' after saving the remaining rows, then clears the list.
    ''' </summary>
    Private RigheEliminate As New List(Of String)

    ''' <summary>
    ''' Locks column moving, resizing, filtering and sorting. The grid therefore shows rows in the
    ''' order they were loaded (by ind) followed by rows added in this session.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata InitializeComponent().
        CTabella1.VisualizzaBottoniSettaggi = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
        Me.BackColor = NT.ColoreSfondo
        CTabella1.Sfondo = NT.ColoreSfondo
    End Sub

    ''' <summary>
    ''' Reverse lookup of NT.ListaTipiScript: returns the first key whose entry has element (1)
    ''' equal to Valore, or 0 when no entry matches. For example, if key 5 maps to an entry whose
    ''' element (1) is "X", passing "X" returns 5. SalvaRiga uses it to rebuild scripttype from the
    ''' tscripttype text shown in the grid.
    ''' </summary>
    Public Function ListaTipiScriptTONumero(Valore As String) As Integer
        Dim ListaInizio As New List(Of Integer)(NT.ListaTipiScript.Keys)
        For Each k As Integer In ListaInizio
            If NT.ListaTipiScript(k)(1) = Valore Then
                Return k
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Dispatches on Verbo. ESPORTASCRIPT comes from the button added in CaricaScript, and AGGIUNGI
    ''' and ELIMINA come from the standard buttons. Any other verb does nothing.
    ''' </summary>
    Private Sub CTabella1_EventoBottonePremuto(sender As Object, e As ButtonEventArgs, Verbo As String) Handles CTabella1.EventoBottonePremuto

        Select Case Verbo

            Case "ESPORTASCRIPT"
                ' Closing the edit form and posting the editor commits a pending cell edit to its
                ' DataRow, so the export reads the values the user sees.
                CTabella1.VistaGriglia.CloseEditForm()
                CTabella1.VistaGriglia.PostEditor()
                Dim Riga As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
                ' A focused row is required because it supplies the default file name, even though
                ' the rows actually exported are the selected ones.
                If IsNothing(Riga) Then
                    FM.VisualizzaErrore(NT.TR(""))
                    Return
                End If
                'Esportazione pacchetto
                Dim savefd As New SaveFileDialog
                ' The "*n*" placeholder in the translated filter text is replaced by
                ' EstensionePacchetto.
                savefd.Filter = Replace(NT.TR("FILETYPE2"), "*n*", EstensionePacchetto)
                savefd.Title = NT.TR("NAMEFILEEXPORT")
                savefd.CheckPathExists = True
                savefd.FileName = NT.RimpiazzaCaratteriVietati(Riga("scriptname"))
                Dim Esito As DialogResult = savefd.ShowDialog()
                ' A cancelled dialog or an empty file name ends the export without writing
                ' anything.
                If savefd.FileName = "" Or Esito <> DialogResult.OK Then
                    Return
                End If
                Dim PercorsoAllegato1 As String = savefd.FileName
                ' The package is a dictionary with two keys: "sync_box" holds one record per
                ' exported row, and "data", added after the loop, holds the header values.
                Dim DatiSync As New Dictionary(Of String, Object)
                DatiSync.Add("sync_box", New List(Of Object))
                ' Maps so_scripts column names to field types, and decides below how each column
                ' value is converted.
                Dim ElencoCampi As Dictionary(Of String, CDati.TipoCampo) = NT.Sistema.ElencoTipoCampi("so_scripts")
                ' Only selected rows are exported, and rows in the Deleted state are skipped.
                For Each RigaScript As DataRow In CTabella1.RigheSelezionate
                    If RigaScript.RowState <> DataRowState.Deleted Then
                        Dim DatiRiga As New Dictionary(Of String, Object)
                        ' Each record repeats the identifying columns outside cvalues and is
                        ' marked as an insert into so_scripts with client 0.
                        DatiRiga.Add("gguid", RigaScript("gguid"))
                        DatiRiga.Add("tid", RigaScript("tid"))
                        DatiRiga.Add("arc", RigaScript("arc"))
                        DatiRiga.Add("ut", RigaScript("ut"))
                        DatiRiga.Add("uta", RigaScript("uta"))
                        DatiRiga.Add("client", 0)
                        DatiRiga.Add("tablename", "so_scripts")
                        DatiRiga.Add("command", "insert")
                        Dim CampiRiga As New Dictionary(Of String, Object)
                        For Each ColScript As DataColumn In CTabella1.TabellaDati.Columns
                            If ElencoCampi.ContainsKey(ColScript.ColumnName) Then
                                ' ContatoreGlobale values go through DB.ControllaNull and dates
                                ' through NT.TidToNum, with DBNull written as 0. Every other known
                                ' type goes through DB.ControllaNullSYNC.
                                Select Case ElencoCampi(ColScript.ColumnName)
                                    Case CDati.TipoCampo.ContatoreGlobale
                                        CampiRiga.Add(ColScript.ColumnName, DB.ControllaNull(ColScript, RigaScript(ColScript.ColumnName)))
                                    Case CDati.TipoCampo.Data
                                        If Not IsDBNull(RigaScript(ColScript.ColumnName)) Then
                                            CampiRiga.Add(ColScript.ColumnName, NT.TidToNum(RigaScript(ColScript.ColumnName)))
                                        Else
                                            CampiRiga.Add(ColScript.ColumnName, 0)
                                        End If
                                    Case Else
                                        CampiRiga.Add(ColScript.ColumnName, DB.ControllaNullSYNC(ColScript, RigaScript(ColScript.ColumnName)))
                                End Select
                            Else
                                ' Columns not listed in ElencoCampi, such as the display columns
                                ' added in CaricaScript, are copied unchanged unless they hold
                                ' byte arrays.
                                If ColScript.DataType.ToString <> "System.Byte[]" Then CampiRiga.Add(ColScript.ColumnName, RigaScript(ColScript.ColumnName))
                            End If
                        Next
                        ' The field values are stored as a JSON string inside the record, not as a
                        ' nested object.
                        DatiRiga.Add("cvalues", Newtonsoft.Json.JsonConvert.SerializeObject(CampiRiga))
                        DatiSync("sync_box").add(DatiRiga)
                    End If
                Next
                Dim DBG As New Dictionary(Of String, Object)
                ' The header carries SuperSEME, a TEMPLATE value of 0 and NT.Sistema.Seme, as they
                ' stand.
                DBG.Add("SSEED", SuperSEME)
                DBG.Add("TEMPLATE", 0)
                DBG.Add("SEED", NT.Sistema.Seme)
                DatiSync.Add("data", DBG)
                ' If NT.SalvaPacchetto returns False, the message it left in Errore is shown and
                ' no confirmation follows.
                If NT.SalvaPacchetto(PercorsoAllegato1, DatiSync, Errore, Nothing) = False Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Return
                End If
                FM.VisualizzaConferma(NT.TR("EXPORTSUCCESS"))
                Return

            Case "AGGIUNGI"
                ' Clears the previous pop-up content before building three submenus: card, table
                ' and program. In each AggiungiVocePopMenu call, the two-element array {category,
                ' TipoScript} is what PremoBottonePOP later reads as e.Item.Tag(0) and Tag(1).
                FM.ResettaPopMenu()
                Dim ListaOpSCHEDA As New List(Of BarItem)
                Dim ITM As BarItem
                ' SCRIPTSCHEDA items are event scripts allowed once per chosen table and type.
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONNEW"), {"SCRIPTSCHEDA", TipoScript.NuovaScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONOPENING"), {"SCRIPTSCHEDA", TipoScript.ApriScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONCLOSING"), {"SCRIPTSCHEDA", TipoScript.ChiudiScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONPRESAVE"), {"SCRIPTSCHEDA", TipoScript.PreSalvataggioScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONRECEIVCOUNTERCARD"), {"SCRIPTSCHEDA", TipoScript.AcquisizioneContatoreScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONPOSTSAVE"), {"SCRIPTSCHEDA", TipoScript.PostSalvataggioScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONPREGARB"), {"SCRIPTSCHEDA", TipoScript.PreCestinoScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONPOSTGARB"), {"SCRIPTSCHEDA", TipoScript.PostCestinoScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONRESTOREGARB"), {"SCRIPTSCHEDA", TipoScript.RipristinoScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONPREDEL"), {"SCRIPTSCHEDA", TipoScript.PreEliminazioneScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONPOSTDEL"), {"SCRIPTSCHEDA", TipoScript.PostEliminazioneScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONPREARCCARD"), {"SCRIPTSCHEDA", TipoScript.PreArchiviazioneScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONPOSTARCCARD"), {"SCRIPTSCHEDA", TipoScript.PostArchiviazioneScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)

                ITM = FM.AggiungiVocePopMenu(NT.TR("ONPREPRINT"), {"SCRIPTSCHEDA", TipoScript.PreStampaScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONPOSTPRINT"), {"SCRIPTSCHEDA", TipoScript.PostStampaScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)
                ' SCRIPTSCHEDA2 also asks for an action name, and uniqueness is then checked by
                ' name rather than by type.
                ITM = FM.AggiungiVocePopMenu(NT.TR("ACTION"), {"SCRIPTSCHEDA2", TipoScript.AzioneScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)
                ' The print action has its own category, AZIONESTAMPASCHEDA, which prompts for the
                ' name with the PRINTER caption.
                ITM = FM.AggiungiVocePopMenu(NT.TR("PRINTER"), {"AZIONESTAMPASCHEDA", TipoScript.AzioneStampaScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONVALUETOMOD"), {"SCRIPTSCHEDA", TipoScript.ValoreInModificaScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONVALUECHANGE"), {"SCRIPTSCHEDA", TipoScript.ValoreCambiatoScheda}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpSCHEDA.Add(ITM)

                FM.AggiungiMenuPopMenu(NT.TR("CARD"), My.Resources.cms32, ListaOpSCHEDA, True)

                Dim ListaOpTAB As New List(Of BarItem)
                ' SCRIPTTABELLA items behave like SCRIPTSCHEDA, but the table prompt and error
                ' messages use the table keys.
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONNEWROW"), {"SCRIPTTABELLA", TipoScript.AggiuntaRigaTabella}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpTAB.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONPRESAVEROW"), {"SCRIPTTABELLA", TipoScript.PreSalvataggioRigaTabella}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpTAB.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONRECEIVCOUNTERTROW"), {"SCRIPTTABELLA", TipoScript.AcquisizioneContatoreRiga}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpTAB.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONPOSTSAVEROW"), {"SCRIPTTABELLA", TipoScript.PostSalvataggioRigaTabella}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpTAB.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONPREGARBROW"), {"SCRIPTTABELLA", TipoScript.PreCestinoRitaTabella}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpTAB.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONPOSTGARBROW"), {"SCRIPTTABELLA", TipoScript.PostCestinoRigaTabella}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpTAB.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONRESTOREROW"), {"SCRIPTTABELLA", TipoScript.RipristinoRigaTabella}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpTAB.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONPREDELROW"), {"SCRIPTTABELLA", TipoScript.PreEliminazioneRigaTabella}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpTAB.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONPOSTDELROW"), {"SCRIPTTABELLA", TipoScript.PostEliminazioneRigaTabella}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpTAB.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONPREARCROW"), {"SCRIPTTABELLA", TipoScript.PreArchiviazioneRiga}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpTAB.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONPOSTARCROW"), {"SCRIPTTABELLA", TipoScript.PostArchiviazioneRiga}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpTAB.Add(ITM)

                ITM = FM.AggiungiVocePopMenu(NT.TR("PREPRINTROW"), {"SCRIPTTABELLA", TipoScript.PreStampaRiga}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpTAB.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("POSTPRINTROW"), {"SCRIPTTABELLA", TipoScript.PostStampaRiga}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpTAB.Add(ITM)

                ' The row action uses SCRIPTTABELLA2, so it asks for a table and then an action
                ' name.
                ITM = FM.AggiungiVocePopMenu(NT.TR("ACTION"), {"SCRIPTTABELLA2", TipoScript.AzioneRigaTabella}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpTAB.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONVALUECHANGEROW"), {"SCRIPTTABELLA", TipoScript.ValoreCambiatoRigaTabella}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpTAB.Add(ITM)
                FM.AggiungiMenuPopMenu(NT.TR("TABLE"), My.Resources.table32, ListaOpTAB, True)

                Dim ListaOpPROGRAMM As New List(Of BarItem)
                ' SCRIPTPROGRAMMA scripts need no table choice; they are stored under "**"
                ' followed by NomeProgramma.
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONOPENDB"), {"SCRIPTPROGRAMMA", TipoScript.AperturaDataBase}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpPROGRAMM.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONOPENPROG"), {"SCRIPTPROGRAMMA", TipoScript.AperturaProgramma}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpPROGRAMM.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONCLOSEPROG"), {"SCRIPTPROGRAMMA", TipoScript.ChiusuraProgramma}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpPROGRAMM.Add(ITM)

                ' AzioneProgramma uses SCRIPTPROGRAMMA2, so the user names the action and the name
                ' must be unused for the program target.
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONACTIONPROF"), {"SCRIPTPROGRAMMA2", TipoScript.AzioneProgramma}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpPROGRAMM.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONRECEIVNEWDATASYNC"), {"SCRIPTPROGRAMMA", TipoScript.RicezioneNuoviDatiSync}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpPROGRAMM.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONRECEIVUPDATASYNC"), {"SCRIPTPROGRAMMA", TipoScript.RicezioneAggiornamentiDatiSync}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpPROGRAMM.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONDELETEDATASYNC"), {"SCRIPTPROGRAMMA", TipoScript.RicezioneEliminazioneDatiSync}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpPROGRAMM.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR(""), {"SCRIPTPROGRAMMA", TipoScript.InizioSincronizzazione}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpPROGRAMM.Add(ITM)
                ITM = FM.AggiungiVocePopMenu(NT.TR("ONSCENDSYNC"), {"SCRIPTPROGRAMMA", TipoScript.FineSincronizzazione}, My.Resources.script32, False)
                AddHandler ITM.ItemClick, AddressOf PremoBottonePOP
                ListaOpPROGRAMM.Add(ITM)
                FM.AggiungiMenuPopMenu(NT.TR("PROGRAM"), My.Resources.razzo32, ListaOpPROGRAMM, True)

                ' FM.BottoniMenuPop is added to FM.PM as an array, and the pop-up opens at the
                ' mouse cursor's screen position.
                FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                Dim P As System.Drawing.Point = Control.MousePosition()
                FM.PM.ShowPopup(P)

            Case "ELIMINA"

                Dim T As DataTable = CTabella1.TabellaDati
                ' When no row is focused, GetDataRow yields Nothing and nothing is removed.
                Dim R As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
                If IsNothing(R) = False Then
                    CTabella1.VistaGriglia.BeginDataUpdate()
                    ' The gguid is recorded before the row leaves the table, because Rows.Remove
                    ' detaches it rather than marking it Deleted, so only this list tells Salva to
                    ' delete it.
                    RigheEliminate.Add(R("gguid"))
                    T.Rows.Remove(R)
                    CTabella1.VistaGriglia.EndDataUpdate()
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Returns True if any row has both this tablename and this scriptname, regardless of type,
    ''' which makes action names unique per table. Rows added but not yet saved count too, because
    ''' the in-memory table is scanned.
    ''' </summary>
    Public Function IsEsisteScriptTabellaAzione(NomeTabella As String, NomeAzione As String) As Boolean
        For Each R As DataRow In CTabella1.TabellaDati.Rows
            If R("tablename") = NomeTabella And R("scriptname") = NomeAzione Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns True if any row has this tablename and this scripttype, which keeps one event script
    ''' per type for each table or for the program target.
    ''' </summary>
    Public Function IsEsisteScriptTabella(NomeTabella As String, TipoScript As TipoScript) As Boolean
        For Each R As DataRow In CTabella1.TabellaDati.Rows
            If R("tablename") = NomeTabella And R("scripttype") = TipoScript Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Picks the starting body for a new script by family. Card events and card actions get
    ''' Script_Card, and card field events get Script_FieldCard. Row events and row actions get
    ''' Script_Row, row archive events get Script_GGUIDRow, and row value changes get
    ''' Script_FieldRow. Program and sync-boundary types get Script_Program.
    ''' </summary>
    Public Function CaricaTemplateScript(Tipo As TipoScript) As String
        Select Case Tipo
            Case NuovaScheda : Return My.Resources.Script_Card
            Case ApriScheda : Return My.Resources.Script_Card
            Case PreSalvataggioScheda : Return My.Resources.Script_Card
            Case AcquisizioneContatoreScheda : Return My.Resources.Script_Card
            Case PostSalvataggioScheda : Return My.Resources.Script_Card
            Case PreCestinoScheda : Return My.Resources.Script_Card
            Case PostCestinoScheda : Return My.Resources.Script_Card
            Case RipristinoScheda : Return My.Resources.Script_Card
            Case PreEliminazioneScheda : Return My.Resources.Script_Card
            Case PostEliminazioneScheda : Return My.Resources.Script_Card

            Case PreStampaScheda : Return My.Resources.Script_Card
            Case PostStampaScheda : Return My.Resources.Script_Card
            Case AzioneScheda : Return My.Resources.Script_Card
            Case AzioneStampaScheda : Return My.Resources.Script_Card
            Case ChiudiScheda : Return My.Resources.Script_Card

            ' The two card field events share Script_FieldCard instead of the plain card template.
            Case ValoreInModificaScheda : Return My.Resources.Script_FieldCard
            Case ValoreCambiatoScheda : Return My.Resources.Script_FieldCard

            Case PreArchiviazioneScheda : Return My.Resources.Script_Card
            Case PostArchiviazioneScheda : Return My.Resources.Script_Card

            Case AggiuntaRigaTabella : Return My.Resources.Script_Row
            Case PreSalvataggioRigaTabella : Return My.Resources.Script_Row
            Case AcquisizioneContatoreRiga : Return My.Resources.Script_Row
            Case PostSalvataggioRigaTabella : Return My.Resources.Script_Row
            Case PreCestinoRitaTabella : Return My.Resources.Script_Row
            Case PostCestinoRigaTabella : Return My.Resources.Script_Row
            Case RipristinoRigaTabella : Return My.Resources.Script_Row
            Case PreEliminazioneRigaTabella : Return My.Resources.Script_Row
            Case PostEliminazioneRigaTabella : Return My.Resources.Script_Row

            ' Row archive events use Script_GGUIDRow, unlike the other row events.
            Case PreArchiviazioneRiga : Return My.Resources.Script_GGUIDRow
            Case PostArchiviazioneRiga : Return My.Resources.Script_GGUIDRow

            Case AzioneRigaTabella : Return My.Resources.Script_Row
            Case ValoreCambiatoRigaTabella : Return My.Resources.Script_FieldRow

            Case AperturaDataBase : Return My.Resources.Script_Program
            Case AperturaProgramma : Return My.Resources.Script_Program
            Case ChiusuraProgramma : Return My.Resources.Script_Program
            Case AzioneProgramma : Return My.Resources.Script_Program
            ' New and updated sync data share Script_DataSync, while sync deletions use
            ' Script_DeleteSync.
            Case RicezioneNuoviDatiSync : Return My.Resources.Script_DataSync
            Case RicezioneAggiornamentiDatiSync : Return My.Resources.Script_DataSync
            Case RicezioneEliminazioneDatiSync : Return My.Resources.Script_DeleteSync
            Case InizioSincronizzazione : Return My.Resources.Script_Program
            Case FineSincronizzazione : Return My.Resources.Script_Program
            ' ImportazioneDati has a template here but no item in the AGGIUNGI menu.
            Case ImportazioneDati : Return My.Resources.Script_Program
            ' Types not listed return an empty string.
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' Appends a row for the target and type and fills every column the grid and SalvaRiga need. NN
    ''' is True, so MODATT reports a change and SalvaRiga writes the row. The gguid is left as
    ''' DB.AggiungiRigaVuota set it; SalvaRiga inserts rows whose gguid is empty or six characters
    ''' long.
    ''' </summary>
    Public Sub AggiungiNuovaRigaTabella(NomeTabella As String, Tipo As TipoScript, Optional NomeScript As String = "")

        Dim T As DataTable = CTabella1.TabellaDati
        Dim NuovaRiga As DataRow = DB.AggiungiRigaVuota(NT.Sistema, T, Errore)
        ' If DB.AggiungiRigaVuota returns Nothing, the error is shown and no column is filled.
        If IsNothing(NuovaRiga) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Return
        End If
        CTabella1.VistaGriglia.BeginDataUpdate()
        NuovaRiga("tablename") = NomeTabella
        ' Without an explicit name, the script is named after its type's display text, element (1)
        ' of the NT.ListaTipiScript entry.
        If NomeScript = "" Then
            NuovaRiga("scriptname") = NT.ListaTipiScript(Tipo)(1)
        Else
            NuovaRiga("scriptname") = NomeScript
        End If
        NuovaRiga("scripttype") = Tipo
        ' tscripttype is the value SalvaRiga converts back into scripttype with
        ' ListaTipiScriptTONumero, so both columns must match.
        NuovaRiga("tscripttype") = NT.ListaTipiScript(Tipo)(1)
        NuovaRiga("NN") = True
        NuovaRiga("tedita") = NT.TR("EDIT1")
        ' The body is the template from CaricaTemplateScript passed through NT.CRIPTA.
        NuovaRiga("scriptbody") = NT.CRIPTA(CaricaTemplateScript(Tipo), "")
        ' Both scriptenable and abilitato start at 1. The grid edits abilitato, and SalvaRiga
        ' copies it back into scriptenable.
        NuovaRiga("scriptenable") = 1
        NuovaRiga("abilitato") = 1
        ' ind becomes one more than the largest ind among non-deleted rows. For example, rows with
        ' ind 1, 2 and 5 give 6.
        Dim Oneo As Integer = 0
        For Each Rg As DataRow In T.Rows
            If Rg.RowState <> DataRowState.Deleted AndAlso Rg("ind") > Oneo Then
                Oneo = Rg("ind")
            End If
        Next
        NuovaRiga("ind") = Oneo + 1

        CTabella1.VistaGriglia.EndDataUpdate()
    End Sub

    ''' <summary>
    ''' Reads the category from Tag(0) and the TipoScript from Tag(1). It then resolves the target,
    ''' either the program pseudo-table or a table chosen with NT.SceltaTabella, and asks for an
    ''' action name where the category needs one. It rejects duplicates and finally calls
    ''' AggiungiNuovaRigaTabella. An empty table choice or action name cancels without a message,
    ''' and any exception is shown through FM.VisualizzaErrore.
    ''' </summary>
    Sub PremoBottonePOP(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            Select Case e.Item.Tag(0)
                Case "SCRIPTPROGRAMMA"
                    ' Program scripts share the target "**" & NomeProgramma, so at most one event
                    ' script of each type can exist for the program.
                    If IsEsisteScriptTabella("**" & NomeProgramma, CType(e.Item.Tag(1), TipoScript)) = True Then
                        FM.VisualizzaErrore(NT.TR("SCRIPTALREADYEXISTPROG"))
                        Return
                    End If
                    AggiungiNuovaRigaTabella("**" & NomeProgramma, CType(e.Item.Tag(1), TipoScript))
                Case "SCRIPTPROGRAMMA2"
                    ' The program action name is checked against existing names for the program
                    ' target, not against its type.
                    Dim NomeAct As String = NT.CINPUT(NT.TR("NAMEACTION"), NT.TR("ACTION"), False)
                    If NomeAct = "" Then Return
                    If IsEsisteScriptTabellaAzione("**" & NomeProgramma, NomeAct) = True Then
                        FM.VisualizzaErrore(NT.TR("SCRIPTACTALREADYEXISTPROG"))
                        Return
                    End If
                    AggiungiNuovaRigaTabella("**" & NomeProgramma, CType(e.Item.Tag(1), TipoScript), NomeAct)
                Case "SCRIPTSCHEDA"
                    ' The card path differs from SCRIPTTABELLA only in the prompt and error
                    ' translation keys.
                    Dim NomeTab As String = NT.SceltaTabella(NT.TR("SELECTCARD"))
                    If NomeTab = "" Then Return
                    If IsEsisteScriptTabella(NomeTab, CType(e.Item.Tag(1), TipoScript)) = True Then
                        FM.VisualizzaErrore(NT.TR("SCRIPTALREADYEXISTCARD"))
                        Return
                    End If
                    AggiungiNuovaRigaTabella(NomeTab, CType(e.Item.Tag(1), TipoScript))
                Case "SCRIPTSCHEDA2"
                    Dim NomeTab As String = NT.SceltaTabella(NT.TR("SELECTCARD"))
                    If NomeTab = "" Then Return
                    Dim NomeAct As String = NT.CINPUT(NT.TR("NAMEACTION"), NT.TR("ACTION"), False)
                    If NomeAct = "" Then Return
                    If IsEsisteScriptTabellaAzione(NomeTab, NomeAct) = True Then
                        FM.VisualizzaErrore(NT.TR("SCRIPTACTALREADYEXISTCARD"))
                        Return
                    End If
                    AggiungiNuovaRigaTabella(NomeTab, CType(e.Item.Tag(1), TipoScript), NomeAct)

                ' The print action is checked against action names of the same table, so it cannot
                ' reuse a name already taken by a card action.
                Case "AZIONESTAMPASCHEDA"
                    Dim NomeTab As String = NT.SceltaTabella(NT.TR("SELECTCARD"))
                    If NomeTab = "" Then Return
                    Dim NomeAct As String = NT.CINPUT(NT.TR("NAMEACTION"), NT.TR("PRINTER"), False)
                    If NomeAct = "" Then Return
                    If IsEsisteScriptTabellaAzione(NomeTab, NomeAct) = True Then
                        FM.VisualizzaErrore(NT.TR("SCRIPTACTALREADYEXISTCARD"))
                        Return
                    End If
                    AggiungiNuovaRigaTabella(NomeTab, CType(e.Item.Tag(1), TipoScript), NomeAct)

                Case "SCRIPTTABELLA"
                    Dim NomeTab As String = NT.SceltaTabella(NT.TR("SELECTTABLE"))
                    If NomeTab = "" Then Return
                    If IsEsisteScriptTabella(NomeTab, CType(e.Item.Tag(1), TipoScript)) = True Then
                        FM.VisualizzaErrore(NT.TR("SCRIPTALREADYEXISTTAB"))
                        Return
                    End If
                    AggiungiNuovaRigaTabella(NomeTab, CType(e.Item.Tag(1), TipoScript))
                ' The row action asks for the table first and then the name, and the name must be
                ' unused for that table.
                Case "SCRIPTTABELLA2"
                    Dim NomeTab As String = NT.SceltaTabella(NT.TR("SELECTTABLE"))
                    If NomeTab = "" Then Return
                    Dim NomeAct As String = NT.CINPUT(NT.TR("NAMEACTION"), NT.TR("ACTION"), False)
                    If NomeAct = "" Then Return
                    If IsEsisteScriptTabellaAzione(NomeTab, NomeAct) = True Then
                        FM.VisualizzaErrore(NT.TR("SCRIPTACTALREADYEXISTTAB"))
                        Return
                    End If
                    AggiungiNuovaRigaTabella(NomeTab, CType(e.Item.Tag(1), TipoScript), NomeAct)
            End Select

        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the grid columns only when the view has none or there is no data table, then loads
    ''' the scripts and sets PrimoCaricamento to False. It returns False when a column cannot be
    ''' added, with errore filled by DB.AggiungiColonnaGriglia. Any exception is reported as E356.
    ''' </summary>
    Public Function CaricaScript(ByRef errore As CErrore) As Boolean
        errore.Reset()
        If Not PrimoCaricamento Then
            Return True
        End If
        Try
            If CTabella1.VistaGriglia.Columns.Count = 0 Or IsNothing(CTabella1.TabellaDati) Then
                CTabella1.VistaGriglia.Columns.Clear()
                CTabella1.SelezioneMultipla = True
                CTabella1.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = True
                CTabella1.VisualizzaBottone(CTabella.TipoBottone.Elimina) = True
                CTabella1(CTabella.TipoBottone.Aggiungi) = True
                CTabella1(CTabella.TipoBottone.Elimina) = True
                CTabella1.VisualizzaBottone(CTabella.TipoBottone.Giu) = False
                CTabella1.VisualizzaBottone(CTabella.TipoBottone.Su) = False
                ' Adds the ESPORTASCRIPT button handled in CTabella1_EventoBottonePremuto.
                CTabella1.AggiungiBottone(NT.TR(""), "ESPORTASCRIPT", My.Resources.esporta16)

                Dim Col As DevExpress.XtraGrid.Columns.GridColumn

                ' The grid shows tablename, scriptname, tscripttype, abilitato and tedita;
                ' scripttype and scriptbody are not shown as columns.
                Col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tablename", NT.TR("TABLENAME"), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, errore, False)
                If IsNothing(Col) Then Return False

                Col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "scriptname", NT.TR("SCRIPTNAME"), 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, errore, False)
                If IsNothing(Col) Then Return False
                Col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tscripttype", NT.TR("SCRIPTTYPE"), 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, errore, False)
                If IsNothing(Col) Then Return False

                Col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "abilitato", NT.TR("ENABLE"), 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                If IsNothing(Col) Then Return False
                Col.OptionsColumn.FixedWidth = True
                Col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tedita", NT.TR("SCRIPTBODY"), 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                If IsNothing(Col) Then Return False
                Col.OptionsColumn.FixedWidth = True
                ' The tedita column uses a hyperlink editor registered in the grid's repository,
                ' and clicking it runs PremutoEditazione for the focused row.
                Dim xip As New RepositoryItemHyperLinkEdit
                AddHandler xip.Click, AddressOf PremutoEditazione
                CTabella1.VistaGriglia.GridControl.RepositoryItems.Add(xip)
                Col.ColumnEdit = xip

            End If

            ' Only rows with eli=0 are read, ordered by ind, which is also the order Salva saves
            ' them in.
            Dim TabellaScript As DataTable = NT.Sistema.Tabella("SELECT * FROM so_scripts WHERE eli=0 ORDER BY ind")
            ' Four display columns absent from so_scripts are added: trepotscript, which nothing
            ' here fills, tscripttype, tedita and abilitato.
            Dim Campo As DataColumn = New DataColumn
            Campo.ColumnName = "trepotscript"
            Campo.DataType = System.Type.GetType("System.String")
            TabellaScript.Columns.Add(Campo)
            Campo = New DataColumn
            Campo.ColumnName = "tscripttype"
            Campo.DataType = System.Type.GetType("System.String")
            TabellaScript.Columns.Add(Campo)
            Campo = New DataColumn
            Campo.ColumnName = "tedita"
            Campo.DataType = System.Type.GetType("System.String")
            TabellaScript.Columns.Add(Campo)
            Campo = New DataColumn
            Campo.ColumnName = "abilitato"
            Campo.DataType = System.Type.GetType("System.Int32")
            TabellaScript.Columns.Add(Campo)
            For Each R As DataRow In TabellaScript.Rows
                If R.RowState <> DataRowState.Deleted Then
                    ' tscripttype comes from the type list entry for the stored scripttype, tedita
                    ' gets the link caption, and abilitato copies scriptenable so the check column
                    ' can edit it.
                    R("tscripttype") = NT.ListaTipiScript(CInt(R("scripttype")))(1)
                    R("tedita") = NT.TR("EDIT1")
                    R("abilitato") = R("scriptenable")
                End If
            Next
            ' Assigning a new table replaces whatever data the grid held before.
            CTabella1.TabellaDati = TabellaScript
            PrimoCaricamento = False

        Catch ex As Exception
            errore.CodiceErrore = "E356"
            errore.MessaggioErrore = ex.Message

            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Opens FEditorScript with a reference to this control and the focused row. Show does not
    ''' wait, so several editor windows can be open at once, each holding its own row.
    ''' </summary>
    Private Sub PremutoEditazione(sender As Object, e As EventArgs)
        Dim FSE As New FEditorScript
        FSE.CEditor = Me
        FSE.Riga = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        FSE.Show()
    End Sub

    ''' <summary>
    ''' Works in two phases. First it inserts a minimal row when the gguid is empty or six
    ''' characters long. Then, only if NN is True, it runs a full UPDATE and refreshes the in-memory
    ''' script lists. A row with NN False and a real gguid causes no database call. Exceptions are
    ''' reported as E357.
    ''' </summary>
    Public Function SalvaRiga(Riga As DataRow, errore As CErrore) As Boolean
        errore.Reset()
        Try
            Dim SQL As String
            ' For example, a gguid of "" or six characters leads to an INSERT, while a
            ' 36-character Guid string skips it.
            If Riga("gguid") = "" Or Len(Riga("gguid")) = 6 Then
                '******************* INSERIMENTO **********************!
                Riga("NN") = True
                ' Guid.NewGuid.ToString gives a 36-character string, so a saved row is never taken
                ' as new again.
                Dim NuovoGguid As String = Guid.NewGuid.ToString
                ' The gguid is stored on the row only after the INSERT succeeds, so after a
                ' failure the row still counts as new.
                If NT.Sistema.EseguiSQL("INSERT INTO so_scripts(gguid,ind,utc,tidc) VALUES ('" & NuovoGguid & "'," & Riga("ind") & ",'" & NT.CONVAP(NT.Sistema.NomeUtente) & "'," & NT.NTID & ")", errore, "309", False) = False Then Return False
                Riga("gguid") = NuovoGguid
            End If

            '******************* SALVATAGGIO **********************
            If Riga("NN") = True Then
                ' Writes every column, with tid set to NT.NTID and ut set to the current user
                ' name. Text values go through NT.CONVAP, and numeric values are appended as their
                ' text.
                SQL = "UPDATE so_scripts SET tid=" & NT.NTID & ","
                SQL = SQL & "eli=" & Riga("eli").ToString & ","
                SQL = SQL & "arc=" & Riga("arc").ToString & ","
                SQL = SQL & "ind=" & Riga("ind").ToString & ","
                SQL = SQL & "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
                SQL = SQL & "uta='" & NT.CONVAP(Riga("uta").ToString) & "',"
                SQL = SQL & "gguidp='" & NT.CONVAP(Riga("gguidp").ToString) & "',"
                SQL = SQL & "tap='" & NT.CONVAP(Riga("tap").ToString) & "',"
                SQL = SQL & "dsp='" & NT.CONVAP(Riga("dsp").ToString) & "',"
                SQL = SQL & "dsc='" & NT.CONVAP(Riga("dsc").ToString) & "',"
                SQL = SQL & "dsq1=" & Riga("dsq1").ToString & ","
                SQL = SQL & "dsq2=" & Riga("dsq2").ToString & ","
                SQL = SQL & "exp='" & NT.CONVAP(Riga("exp").ToString) & "',"
                SQL = SQL & "tablename='" & NT.CONVAP(Riga("tablename")) & "',"
                SQL = SQL & "scriptname='" & NT.CONVAP(Riga("scriptname")) & "',"
                ' scripttype is recomputed from the displayed type text, so text that matches no
                ' entry gives 0.
                Riga("scripttype") = ListaTipiScriptTONumero(Riga("tscripttype"))
                SQL = SQL & "scripttype=" & Riga("scripttype") & ","
                ' The grid's abilitato value becomes the stored scriptenable.
                Riga("scriptenable") = Riga("abilitato")
                SQL = SQL & "scriptenable=" & Riga("scriptenable") & ","
                SQL = SQL & "scriptbody='" & NT.CONVAP(Riga("scriptbody")) & "' WHERE gguid='" & NT.CONVAP(Riga("gguid").ToString) & "'"
                If NT.Sistema.EseguiSQL(SQL, errore, "310", False) = False Then Return False
                ' NN is cleared only after the UPDATE succeeds, so a failed save leaves the row
                ' pending for MODATT and for the next Salva.
                Riga("NN") = False

                '********************* Inserimento script nella lista degli script **********************
                If Riga("scriptenable") = 1 Then
                    Dim TROVATO As Boolean = False
                    For Each script As Object() In NT.Sistema.ElencoScript
                        If script(0) = Riga("tablename") And script(1) = Riga("scripttype") And
                            script(5) = Riga("gguid") Then
                            script(2) = Riga("scriptname")
                            script(4) = Riga("scriptenable")
                            TROVATO = True
                            Exit For
                        End If
                    Next
                    If TROVATO = False Then
                        ' If NT.GeneraScript returns Nothing, SalvaRiga returns False with errore
                        ' as GeneraScript left it.
                        Dim IT As IScript = NT.GeneraScript(Riga("scriptbody"), True, Riga("scripttype"), errore)
                        If IsNothing(IT) Then Return False
                        NT.Sistema.ElencoScript.Add({Riga("tablename"), Riga("scripttype"), Riga("scriptname"), IT, Riga("scriptenable"), Riga("gguid")})
                        ' Action types are kept out of IndiceScript. Event types are indexed by
                        ' tablename & "-" & scripttype, and any earlier entry under that key is
                        ' replaced. For example, table T1 with scripttype 3 uses the key "T1-3".
                        If Riga("scripttype") <> AzioneScheda And
                           Riga("scripttype") <> AzioneRigaTabella _
                           And Riga("scripttype") <> AzioneProgramma _
                           And Riga("scripttype") <> AzioneStampaScheda Then
                            If NT.Sistema.IndiceScript.ContainsKey(Riga("tablename") & "-" & Riga("scripttype")) Then
                                NT.Sistema.IndiceScript.Remove(Riga("tablename") & "-" & Riga("scripttype"))
                            End If
                            NT.Sistema.IndiceScript.Add(Riga("tablename") & "-" & Riga("scripttype"), IT)
                        End If
                    End If
                Else
                    ' A disabled script loses its index key and its first matching ElencoScript
                    ' entry. Exit For follows Remove directly, so the loop stops before the
                    ' changed list is enumerated again.
                    If NT.Sistema.IndiceScript.ContainsKey(Riga("tablename") & "-" & Riga("scripttype")) Then
                        NT.Sistema.IndiceScript.Remove(Riga("tablename") & "-" & Riga("scripttype"))
                    End If
                    For Each script() As Object In NT.Sistema.ElencoScript
                        If script(0) = Riga("tablename") And script(1) = Riga("scripttype") And
                            script(5) = Riga("gguid") Then
                            NT.Sistema.ElencoScript.Remove(script)
                            Exit For
                        End If
                    Next
                End If
            End If

            ' Runs for every row passed in, saved or not, whenever FM is set.
            If IsNothing(FM) = False Then FM.VisualizzaPulsanteScript()

        Catch ex As Exception
            errore.CodiceErrore = "E357"
            errore.MessaggioErrore = ex.Message

            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Commits any open cell edit, then saves rows in table order and stops at the first failure;
    ''' rows saved before it stay saved. It then deletes the removed gguids and resets the control's
    ''' flag. Exceptions are reported as E358.
    ''' </summary>
    Public Function Salva(ByRef errore As CErrore) As Boolean Implements IOpzioni.Salva


        errore.Reset()
        Try
            CTabella1.VistaGriglia.CloseEditor()
            CTabella1.VistaGriglia.PostEditor()

            Dim t As DataTable = CTabella1.TabellaDati
            For Each r As DataRow In t.Rows
                If SalvaRiga(r, errore) = False Then Return False
            Next

            '******************* ELIMINAZIONE **********************
            For Each IDR As String In RigheEliminate
                ' Empty or six-character gguids belong to rows that SalvaRiga never inserted, so
                ' removing them needs no database call.
                If IDR <> "" And Len(IDR) <> 6 Then
                    ' If a deletion fails, Salva returns before the list is cleared, so the next
                    ' Salva tries every listed gguid again.
                    If DB.EliminaDefinitivamenteLight(NT.Sistema, "so_scripts", IDR, errore) = False Then
                        Return False
                    End If
                End If
            Next
            RigheEliminate.Clear()


            ' After this reset, MODATT returns True only if some row still has NN True.
            CTabella1.MODATT = False


        Catch ex As Exception
            errore.CodiceErrore = "E358"
            errore.MessaggioErrore = ex.Message

            Return False
        End Try
        Return True
    End Function

End Class
