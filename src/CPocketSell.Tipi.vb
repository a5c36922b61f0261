' Holds the shared types of the CPocketSell partial class and two output routines. CErrore stores
' the current error code and message, and when a message is set it may queue the error as a
' dictionary into MMain.NT.ElencoMessaggiErrori. CreaDocumentoPDF lays out a CLUA.Document and any
' child prints in the TX Text Control MMain.FM.TestoCopia and saves the result as a PDF in the
' temp folder. CPrintedReport loads a DevExpress XtraReport file, binds an optional DataTable and
' shows a print preview. Callers must set CodiceErrore before MessaggioErrore, because the message
' setter reads the current code.
Imports System.IO
Imports System.Runtime.InteropServices

Partial Class CPocketSell

    Public Structure DatPercorsoFile
        Dim PercorsoCompleto As String
        Dim PercorsoFile As String
        Dim NomeFile As String
        Dim NomeFileCompleto As String
        Dim EstensioneFile As String
    End Structure

    ''' <summary>
    ''' Holds one error code and message pair. The code "E000" means no error; it is the starting
    ''' value and the value Reset restores.
    ''' </summary>
    Friend Class CErrore


        Public Sub Reset()
            _CodiceErrore = "E000"
            _MessaggioErrore = ""
        End Sub
        ''' <summary>
        ''' Codes that are stored normally but never queued for sending. The constructor fills this
        ''' list, and the setter matches it against the trimmed current code.
        ''' </summary>
        Private CodiciInterni As New List(Of String)
        Private _CodiceErrore As String = "E000"
        Private _MessaggioErrore As String = ""
        Public Property CodiceErrore() As String
            Get
                Return _CodiceErrore
            End Get
            Set(value As String)
                _CodiceErrore = value
            End Set
        End Property
        ''' <summary>
        ''' Setting an empty string changes nothing, so the previous message stays. For any code
        ''' other than "E000" or "AAA" the stored text becomes "code - text". For example, code
        ''' "E101" with "file mancante" is stored as "E101 - file mancante".
        ''' </summary>
        Public Property MessaggioErrore() As String
            Get
                Return _MessaggioErrore
            End Get
            Set(value As String)
                If Not value = "" Then
                    If Not _CodiceErrore = "E000" And Not _CodiceErrore = "AAA" Then
                        _MessaggioErrore = _CodiceErrore + " - " + value
                    Else
                        _MessaggioErrore = value
                    End If
                    ' The error is queued only when the code is not "E000", "AAA" or empty, the
                    ' current account does not contain the fixed domain checked below, and the
                    ' trimmed code is not in CodiciInterni. For example, "E245" is stored with its
                    ' prefix but is not queued.
                    Dim Manda As Boolean = False
                    If Not _CodiceErrore = "E000" And Not _CodiceErrore = "AAA" And Not _CodiceErrore = "" Then
                        Manda = True
                    End If
                    If InStr(MMain.NT.AccountAttuale, "@sviluppo.example") > 0 Then Manda = False
                    If CodiciInterni.Contains(Trim(_CodiceErrore)) Then Manda = False
                    If Manda Then
                        Try
                            ' With no account the property exits after the message is already
                            ' stored, so only queuing is skipped. Any exception raised while
                            ' queuing is swallowed, so setting the message never fails because of
                            ' it.
                            If MMain.NT.AccountAttuale = "" Then Exit Property
                            Dim MsgErrore As New Dictionary(Of String, String)
                            MsgErrore.Add("codice", _CodiceErrore)
                            ' The description puts the application version in front of the already
                            ' prefixed message. The other entries identify the user, the system
                            ' seed and the language.
                            MsgErrore.Add("descrizione", Application.ProductVersion.ToString + " - " + _MessaggioErrore)
                            MsgErrore.Add("ida", MMain.NT.IDAnonimo)
                            MsgErrore.Add("user", MMain.NT.AccountAttuale)
                            MsgErrore.Add("seme", MMain.NT.Sistema.Seme)
                            MsgErrore.Add("lingua", MMain.NT.Lingua)
                            MMain.NT.ElencoMessaggiErrori.Add(MsgErrore)
                        Catch e As Exception

                        End Try
                    End If

                End If
            End Set
        End Property
        ''' <summary>
        ''' Fills the list of codes that are excluded from sending. Contains only tests membership,
        ''' so the order of the entries has no effect.
        ''' </summary>
        Public Sub New()
            CodiciInterni.Add("EAAA") 'Satellizer Client-ID inesatto
            CodiciInterni.Add("E312") 'Filtro non valido e03
            CodiciInterni.Add("401") 'FAILED_TOKEN
            CodiciInterni.Add("409") 'TOKEN CONCORRENTE - Servizio web non attivo
            CodiciInterni.Add("415") 'Errore deserializzazione tipi non basilari (es.Json)
            CodiciInterni.Add("420") 'eLUA non abilitato vecchio servizio
            CodiciInterni.Add("413") 'STOP PER FAIR USAGE - vecchio servizio
            CodiciInterni.Add("EDOP") 'ANOMALIE Client - Post Risorsa vuota
            CodiciInterni.Add("E076C") 'controlli Lunghezza campo
            CodiciInterni.Add("eLUA3") 'controlli Lunghezza campo
            CodiciInterni.Add("eLUA4") 'controlli Lunghezza campo
            CodiciInterni.Add("eLUA5") 'controlli Lunghezza campo 
            CodiciInterni.Add("E245") 'Scheda di default mancante
            CodiciInterni.Add("E285") 'errore format lua script
            CodiciInterni.Add("E286") 'errore syntax lua script
            CodiciInterni.Add("E246") 'filtro non valido
            CodiciInterni.Add("243") 'nome filtro non presente 
            CodiciInterni.Add("E296") 'Anomalie contro di sincronizzazione
            CodiciInterni.Add("E998") 'Anomalie contro di sincronizzazione
            CodiciInterni.Add("E044") 'Questo record non è in sequenza
            CodiciInterni.Add("E289") 'Syntax error sript stampa
            CodiciInterni.Add("E327") 'Syntax error sript stampa
            CodiciInterni.Add("E388") 'Syntax error funzioni TMaker
            CodiciInterni.Add("E074") 'Scheda di default non assegnata
            CodiciInterni.Add("E331") 'Nome non valido
            CodiciInterni.Add("LIMIT_DEMO") 'Limite versione demo raggiunto
            CodiciInterni.Add("-") 'Errore non bloccante
            CodiciInterni.Add("E279AA") 'Errore non bloccante
            CodiciInterni.Add("LIMIT_DEMO") 'Limite versione demo raggiunto

        End Sub
    End Class

    ''' <summary>
    ''' Kinds of script events, looked up by numeric value. The values do not follow declaration
    ''' order; AzioneStampaScheda is 41 and sits between 13 and 14. New members therefore need a
    ''' value that is not already used.
    ''' </summary>
    Enum TipoScript
        Nessuno = 0
        NuovaScheda = 1
        ApriScheda = 2

        PreSalvataggioScheda = 3
        PostSalvataggioScheda = 4

        PreCestinoScheda = 5
        PostCestinoScheda = 6

        RipristinoScheda = 7

        PreEliminazioneScheda = 8
        PostEliminazioneScheda = 9

        PreStampaScheda = 10
        PostStampaScheda = 11

        AzioneScheda = 12
        ChiudiScheda = 13
        AzioneStampaScheda = 41

        ValoreInModificaScheda = 14
        ValoreCambiatoScheda = 15

        PreArchiviazioneScheda = 30
        PostArchiviazioneScheda = 31

        AggiuntaRigaTabella = 16

        PreSalvataggioRigaTabella = 17
        PostSalvataggioRigaTabella = 18

        PreCestinoRitaTabella = 19
        PostCestinoRigaTabella = 20

        RipristinoRigaTabella = 21


        PreEliminazioneRigaTabella = 22
        PostEliminazioneRigaTabella = 23

        AzioneRigaTabella = 24
        ValoreCambiatoRigaTabella = 25

        PreArchiviazioneRiga = 32
        PostArchiviazioneRiga = 33

        AperturaDataBase = 26

        ' evento inserito 6.x.x.8
        AperturaProgramma = 27
        ChiusuraProgramma = 28
        AzioneProgramma = 29
        ' evento inserito 6.x.x.8

        RicezioneNuoviDatiSync = 34
        RicezioneAggiornamentiDatiSync = 35
        InizioSincronizzazione = 36
        FineSincronizzazione = 37
        RicezioneEliminazioneDatiSync = 38

        AcquisizioneContatoreScheda = 39
        AcquisizioneContatoreRiga = 40

        PreStampaRiga = 42
        PostStampaRiga = 43

        PulsanteScheda = 44
        PulsanteProgramma = 45
        ModificaUtenti = 46
        ImportazioneDati = 47
        SuSezione = 48
        Funzione = 49
    End Enum

    ''' <summary>
    ''' Named numeric constants. Invoice4Nios and Invoice4Cloud share one value, so turning that
    ''' value back into a name gives only one of the two.
    ''' </summary>
    Enum SuperSemi
        Zenrerex = 12324348
        Ardesya = 348270402
        PocketSell = 470378633
        ReportOne = 274927132
        GATrasporti = 238096191
        LinkTools = 932712398
        Dtec = 36849561
        GPulizie = 54632987
        Wipee = 595281234
        OneOrder = 238261246
        Invoice4Nios = 753689412
        PayO = 982643940
        TMaker = 476389287
        DigitCSM = 348961238
        Tallulah = 275027264
        Invoice4Cloud = 753689412
        MiniMes = 965873654
        Alea = 986327683
        Sarba = 354778324
    End Enum

    Structure TipComandoLua
        Dim Comando As String
        Dim Descrizione As String
        Dim SoloWindows As Integer
    End Structure

    ''' <summary>
    ''' Account settings. The defaults mean no account is loaded: empty strings, IdAccount -1, not
    ''' registered, and an empty Sistemi list.
    ''' </summary>
    Friend Class CSettaggi
        Public TokenAccount As String = ""
        Public UtenteInterno As Integer = 0
        Public NomeAccount As String = ""
        Public PasswordAccount As String = ""
        Public MailAccount As String = ""
        Public IdAccount As Integer = -1
        Public Sistemi As New List(Of CSistema)
        Public UtenteRegistrato As Boolean = False
        Public MinutiAssistenza As Single = 0
        Public WhiteLabel As Boolean = False
        Public CustomData As New Dictionary(Of String, Object)
    End Class

    ''' <summary>
    ''' Returns the full path of the saved PDF. It returns "" when MMain.FM is missing or when any
    ''' step throws, so callers must check for "".
    ''' </summary>
    Public Function CreaDocumentoPDF(NomeFile As String, Documento As CLUA.Document) As String


        Try
            If IsNothing(MMain.FM) Then Return ""
            With Documento
                'TX Text Control
                Dim o As String = NomeFile
                ' The control is cleared first so nothing from an earlier document remains. Stampa
                ' is then loaded as RTF, and orientation and page size, in inches, are applied
                ' from the document.
                MMain.FM.TestoCopia.ResetContents()
                MMain.FM.TestoCopia.ViewMode = TXTextControl.ViewMode.PageView
                MMain.FM.TestoCopia.Load(.Stampa, TXTextControl.BinaryStreamType.RichTextFormat)
                MMain.FM.TestoCopia.Landscape = .landscape
                MMain.FM.TestoCopia.PageUnit = TXTextControl.MeasuringUnit.Inch
                MMain.FM.TestoCopia.PageSize.Width = .pagewidth
                MMain.FM.TestoCopia.PageSize.Height = .pageheight
                ' The counters are reset on every call. The page loop then counts non-empty pages
                ' into pagenumber and moves the enumerator only when a page is counted.
                .pagenumber = 0
                .npagine = 0
                .calcolato = False
                Dim pagine = MMain.FM.TestoCopia.GetPages().GetEnumerator()
                pagine.MoveNext()
                For I As Integer = 0 To MMain.FM.TestoCopia.GetPages().Count - 1
                    Dim pagina As TXTextControl.Page = DirectCast(pagine.Current, TXTextControl.Page)
                    ' A page whose length is 1 has its single character deleted and is not
                    ' counted. Empty pages are neither counted nor edited.
                    If pagina.Length = 1 Then
                        MMain.FM.TestoCopia.[Select](pagina.Start - 1, 1)
                        MMain.FM.TestoCopia.Selection.Text = ""
                    ElseIf pagina.Length <> 0 Then
                        .pagenumber += 1
                        pagine.MoveNext()
                    End If
                Next

                .SistemaPagine(MMain.FM.TestoCopia)
                ' npagine adds up the pages of this call, while pagenumber holds only this
                ' document's own pages.
                .npagine += .pagenumber
                ' Child prints and the total page field are handled on every call, as Stampa is
                ' loaded again and calcolato starts over above.
                If Not .calcolato Then
                    ' The local total is this document's own pages plus each child's pagenumber.
                    ' For example, 3 own pages and children of 2 and 1 pages give 6, which is the
                    ' value written into the "<P>" fields.
                    Dim npagine As Integer = .pagenumber
                    For Each ch In .Stampe
                        ' Each child print is appended with RetainPageOptions so it keeps its own
                        ' page settings. SistemaPagine runs again after each append.
                        MMain.FM.TestoCopia.Append(ch.Stampa, TXTextControl.BinaryStreamType.RichTextFormat, TXTextControl.AppendSettings.RetainPageOptions)
                        .SistemaPagine(MMain.FM.TestoCopia)
                        .npagine += ch.pagenumber
                        npagine += ch.pagenumber
                    Next


                    ' The scan starts over after each "<P>" field is filled and removed, because
                    ' removing a field changes the collection's indexes. The loop ends after a
                    ' full pass finds no such field. Fields whose name starts with "<" but is not
                    ' "<P>" are left alone.
                    Dim cont = True
                    While cont
                        cont = False
                        For J As Integer = 0 To MMain.FM.TestoCopia.TextFields.Count - 1
                            Dim campo As TXTextControl.TextField = MMain.FM.TestoCopia.TextFields(J)
                            If Mid$(campo.Name, 1, 1) = "<" Then
                                If campo.Name = "<P>" Then
                                    campo.Text = npagine.ToString
                                    MMain.FM.TestoCopia.TextFields.Remove(campo, True)
                                    cont = True
                                    Exit For
                                End If
                            End If
                        Next
                    End While
                End If
                .calcolato = True
                ' An empty name is replaced by a new GUID. Forbidden characters are then replaced
                ' and ".pdf" is added. An existing file is deleted if possible, and a failed
                ' delete is ignored.
                If o = "" Then
                    o = System.Guid.NewGuid().ToString()
                End If
                o = RimpiazzaCaratteriVietati(o)
                o = o + ".pdf"
                If System.IO.File.Exists(PercorsoTemp + o) Then
                    Try
                        System.IO.File.Delete(MMain.NT.PercorsoTemp + o)
                    Catch ex As Exception

                    End Try
                End If

                ' The PDF is written into MMain.NT.PercorsoTemp, and that same path is returned.
                MMain.FM.TestoCopia.Save(MMain.NT.PercorsoTemp + o, TXTextControl.StreamType.AdobePDF)

                Return MMain.NT.PercorsoTemp + o
            End With

        Catch ex As Exception
            Return ""
        End Try

    End Function
End Class
''' <summary>
''' Wraps one DevExpress XtraReport. FileReport stays Nothing if loading fails, and CercaOggetto and
''' Show check for that case.
''' </summary>
Public Class CPrintedReport
    Private FileReport As DevExpress.XtraReports.UI.XtraReport = Nothing
    Private Elaborato As Boolean = False
    Private _TabellaDati As DataTable
    Public Sub ImpostaNomeCampo(NomeCampo As String, NomeOggetto As String)

    End Sub
    ''' <summary>
    ''' Compares names without regard to case and returns the first match. Only the controls held
    ''' directly by each band are searched, and Nothing is returned when none match.
    ''' </summary>
    Public Function CercaOggetto(NomeOggetto As String) As Object
        If IsNothing(FileReport) Then Return Nothing
        For Each banda As DevExpress.XtraReports.UI.Band In FileReport.Bands
            For Each Oggetto As DevExpress.XtraReports.UI.XRControl In banda.Controls
                If Oggetto.Name.ToLower = NomeOggetto.ToLower Then
                    Return Oggetto
                End If
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads the report from a file path. Any load error is swallowed, so the object is still
    ''' created but holds no report.
    ''' </summary>
    Public Sub New(PercorsoReport As String)
        Try
            FileReport = DevExpress.XtraReports.UI.XtraReport.FromFile(PercorsoReport, True)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub New(BinarioReport As Byte())

    End Sub
    ''' <summary>
    ''' Binds TabellaDati only when one has been set, then builds the document. It does nothing
    ''' without a loaded report.
    ''' </summary>
    Public Sub Elabora()
        If Not IsNothing(FileReport) AndAlso Not Elaborato Then
            If Not IsNothing(_TabellaDati) Then
                FileReport.DataSource = _TabellaDati
            End If
            FileReport.CreateDocument()
        End If

    End Sub
    ''' <summary>
    ''' Builds the document and opens a modal preview. The print tool is disposed when the dialog
    ''' closes.
    ''' </summary>
    Public Sub Show()
        If IsNothing(FileReport) Then Exit Sub
        Elabora()
        Using tool As New DevExpress.XtraReports.UI.ReportPrintTool(FileReport)
            tool.ShowPreviewDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Elabora reads this table when it runs, so it must be set before Elabora or Show is called to
    ''' take effect.
    ''' </summary>
    Public Property TabellaDati As DataTable
        Get
            Return _TabellaDati
        End Get
        Set(value As DataTable)
            _TabellaDati = value

        End Set
    End Property
End Class
