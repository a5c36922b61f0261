' Holds the language layer of CPocketSell. Setting Lingua parses two JSON resources into flat
' key-to-text dictionaries (Traduzioni and TraduzioniInterne), fills placeholder tokens from
' values in MMain, and then rebuilds ListaTipiScript with labels already translated. TR, TRI and
' TRD look keys up in those dictionaries, and in TraduzioniDataBase, and return the key itself
' when no text is found. The last three functions clean or check names against the
' RimpiazzaCaratteri map.
Imports DevExpress.XtraBars
Imports DevExpress.XtraPrinting
Imports System.Drawing.Printing
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraLayout
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.XtraVerticalGrid
Imports System.Windows.Forms
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.API.Native
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraGrid.Menu
Imports Newtonsoft.Json

Partial Friend Class CPocketSell

    Public Property Lingua As String
        Get
            Return _Lingua
        End Get
        Set(value As String)
            _Lingua = value
            ' In debug mode every language resource is parsed in turn, so malformed JSON in any
            ' language shows up here. Each assignment replaces the previous one, and the selection
            ' below replaces them all again.
            If MMain.DebugMode = True Then
                Traduzioni = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.Resources.IT)
                TraduzioniInterne = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.IT)

                Traduzioni = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.Resources.RO)
                TraduzioniInterne = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.RO)

                Traduzioni = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.Resources.ES)
                TraduzioniInterne = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.ES)

                Traduzioni = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.Resources.EN)
                TraduzioniInterne = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.EN)

                Traduzioni = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.Resources.FR)
                TraduzioniInterne = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.FR)
            End If

            ' The comparison ignores case, so "IT" and "it" both select Italian. Any value other
            ' than it, ro, es or fr, including an empty one, falls back to English.
            If LCase(_Lingua) = "it" Then
                Traduzioni = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.Resources.IT)
                TraduzioniInterne = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.IT)
            ElseIf LCase(_Lingua) = "ro" Then
                Traduzioni = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.Resources.RO)
                TraduzioniInterne = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.RO)
            ElseIf LCase(_Lingua) = "es" Then
                Traduzioni = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.Resources.ES)
                TraduzioniInterne = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.ES)
            ElseIf LCase(_Lingua) = "fr" Then
                Traduzioni = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.Resources.FR)
                TraduzioniInterne = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.FR)
            Else
                Traduzioni = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.Resources.EN)
                TraduzioniInterne = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(My.Resources.EN)
            End If

            ' The loop walks a snapshot of the keys because it reassigns values inside the
            ' dictionary while iterating.
            Dim ListaChiavi As List(Of String) = New List(Of String)(TraduzioniInterne.Keys)

            For Each Chiave In ListaChiavi
                ' The *n* token becomes the package extension in lower case and *N* becomes it in
                ' upper case.
                TraduzioniInterne(Chiave) = Replace(TraduzioniInterne(Chiave), "*n*", LCase(MMain.EstensionePacchetto))
                TraduzioniInterne(Chiave) = Replace(TraduzioniInterne(Chiave), "*N*", UCase(MMain.EstensionePacchetto))
                Dim Chr As String = ""

                ' Tokens *I* to *IIII* become the program name with its first K characters in
                ' upper case and the rest in lower case. For a name "pocket", *I* gives "Pocket"
                ' and *II* gives "POcket". Tokens longer than the name stay unchanged, because Chr
                ' only grows while K fits.
                For K = 1 To 4
                    If K <= MMain.NomeProgramma.Length Then
                        Chr = Chr + "I"
                        Dim ValCarat As String = UCase(Mid(MMain.NomeProgramma, 1, K)) & LCase(Mid(MMain.NomeProgramma, K + 1))
                        TraduzioniInterne(Chiave) = Replace(TraduzioniInterne(Chiave), "*" & Chr & "*", ValCarat)
                    End If
                Next
            Next

            ListaChiavi = New List(Of String)(Traduzioni.Keys)

            ' This dictionary gets a different token set from the internal one: *n*, *D*, *SA* and
            ' *SP*. *N* and the *I* tokens are not replaced here.
            For Each Chiave In ListaChiavi
                Traduzioni(Chiave) = Replace(Traduzioni(Chiave), "*n*", LCase(MMain.EstensionePacchetto))
                Traduzioni(Chiave) = Replace(Traduzioni(Chiave), "*D*", MMain.Distributore)
                Traduzioni(Chiave) = Replace(Traduzioni(Chiave), "*SA*", MMain.SiglaAccount)
                Traduzioni(Chiave) = Replace(Traduzioni(Chiave), "*SP*", MMain.SiglaProgramma)
            Next

            ' The list is cleared because Add throws on a key that already exists, and Lingua can
            ' be set more than once. It is rebuilt only after the dictionaries are loaded, because
            ' each label comes from TR.
            ListaTipiScript.Clear()

            ' Each entry maps an integer code to {script type, translated label, category}. The
            ' category is "Scheda", "Tabella" or "Programma". If a label key is missing, TR
            ' returns the key itself as the label.
            ListaTipiScript.Add(0, {CPocketSell.TipoScript.Nessuno, TR("NOTHINGA"), "Nessuno"})
            ListaTipiScript.Add(1, {CPocketSell.TipoScript.NuovaScheda, TR("NEWCARD"), "Scheda"})
            ListaTipiScript.Add(2, {CPocketSell.TipoScript.ApriScheda, TR("OPENCARD"), "Scheda"})
            ListaTipiScript.Add(3, {CPocketSell.TipoScript.PreSalvataggioScheda, TR("PRESAVECARD"), "Scheda"})
            ListaTipiScript.Add(4, {CPocketSell.TipoScript.PostSalvataggioScheda, TR("POSTSAVECARD"), "Scheda"})
            ListaTipiScript.Add(5, {CPocketSell.TipoScript.PreCestinoScheda, TR("PREGARBCARD"), "Scheda"})
            ListaTipiScript.Add(6, {CPocketSell.TipoScript.PostCestinoScheda, TR("POSTGARBCARD"), "Scheda"})
            ListaTipiScript.Add(7, {CPocketSell.TipoScript.RipristinoScheda, TR("RESTORECARD"), "Scheda"})
            ListaTipiScript.Add(8, {CPocketSell.TipoScript.PreEliminazioneScheda, TR("PREDELCARD"), "Scheda"})
            ListaTipiScript.Add(9, {CPocketSell.TipoScript.PostEliminazioneScheda, TR("POSTDELCARD"), "Scheda"})
            ListaTipiScript.Add(10, {CPocketSell.TipoScript.PreStampaScheda, TR("PREPRINTCARD"), "Scheda"})
            ListaTipiScript.Add(11, {CPocketSell.TipoScript.PostStampaScheda, TR("POSTPRINTCARD"), "Scheda"})
            ListaTipiScript.Add(12, {CPocketSell.TipoScript.AzioneScheda, TR("ACTIONONCARD"), "Scheda"})
            ' Code 41 is inserted between 12 and 13, so insertion order does not follow numeric
            ' order.
            ListaTipiScript.Add(41, {CPocketSell.TipoScript.AzioneStampaScheda, TR("PRINTER"), "Scheda"})
            ListaTipiScript.Add(13, {CPocketSell.TipoScript.ChiudiScheda, TR("CLOSECAR"), "Scheda"})
            ListaTipiScript.Add(14, {CPocketSell.TipoScript.ValoreInModificaScheda, TR("VALINMODCARD"), "Scheda"})
            ListaTipiScript.Add(15, {CPocketSell.TipoScript.ValoreCambiatoScheda, TR("VALMODCARD"), "Scheda"})

            ' Entries from 16 to 25 are row-level events and carry the "Tabella" category.
            ListaTipiScript.Add(16, {CPocketSell.TipoScript.AggiuntaRigaTabella, TR("ADDROWONTABLE"), "Tabella"})
            ListaTipiScript.Add(17, {CPocketSell.TipoScript.PreSalvataggioRigaTabella, TR("PRESAVEROWTABLE"), "Tabella"})
            ListaTipiScript.Add(18, {CPocketSell.TipoScript.PostSalvataggioRigaTabella, TR("POSTSAVEROWTABLE"), "Tabella"})
            ListaTipiScript.Add(19, {CPocketSell.TipoScript.PreCestinoRitaTabella, TR("PREGARROWTABLE"), "Tabella"})
            ListaTipiScript.Add(20, {CPocketSell.TipoScript.PostCestinoRigaTabella, TR("POSTGARROWTABLE"), "Tabella"})
            ListaTipiScript.Add(21, {CPocketSell.TipoScript.RipristinoRigaTabella, TR("RESTOREROWTABLE"), "Tabella"})
            ListaTipiScript.Add(22, {CPocketSell.TipoScript.PreEliminazioneRigaTabella, TR("PREDELROWTABLE"), "Tabella"})
            ListaTipiScript.Add(23, {CPocketSell.TipoScript.PostEliminazioneRigaTabella, TR("POSTDELROWTABLE"), "Tabella"})
            ListaTipiScript.Add(24, {CPocketSell.TipoScript.AzioneRigaTabella, TR("ACTIONONROWTABLE"), "Tabella"})
            ListaTipiScript.Add(25, {CPocketSell.TipoScript.ValoreCambiatoRigaTabella, TR("VALUECHANGEONROWTABLE"), "Tabella"})

            ' Entries from 26 to 29 are program-level events: database opening, program open and
            ' close, and program action.
            ListaTipiScript.Add(26, {CPocketSell.TipoScript.AperturaDataBase, TR("SCRIPTOPENDB"), "Programma"})
            ListaTipiScript.Add(27, {CPocketSell.TipoScript.AperturaProgramma, TR("SCRIPTOPENPROG"), "Programma"})
            ListaTipiScript.Add(28, {CPocketSell.TipoScript.ChiusuraProgramma, TR("SCRIPTCLOSEPROG"), "Programma"})
            ListaTipiScript.Add(29, {CPocketSell.TipoScript.AzioneProgramma, TR("SCRIPTACTIONPROG"), "Programma"})

            ListaTipiScript.Add(30, {CPocketSell.TipoScript.PreArchiviazioneScheda, TR("PREARCCARD"), "Scheda"})
            ListaTipiScript.Add(31, {CPocketSell.TipoScript.PostArchiviazioneScheda, TR("POSTARCCARD"), "Scheda"})
            ListaTipiScript.Add(32, {CPocketSell.TipoScript.PreArchiviazioneRiga, TR("PREARCROW"), "Tabella"})
            ListaTipiScript.Add(33, {CPocketSell.TipoScript.PostArchiviazioneRiga, TR("POSTARCROW"), "Tabella"})

            ' Entries from 34 to 38 cover sync events, all under "Programma".
            ListaTipiScript.Add(34, {CPocketSell.TipoScript.RicezioneNuoviDatiSync, TR("RECEIVNEWDATASYNC"), "Programma"})
            ListaTipiScript.Add(35, {CPocketSell.TipoScript.RicezioneAggiornamentiDatiSync, TR("RECEIVUPDATASYNC"), "Programma"})
            ListaTipiScript.Add(36, {CPocketSell.TipoScript.InizioSincronizzazione, TR("SCSTARTSYNC"), "Programma"})
            ListaTipiScript.Add(37, {CPocketSell.TipoScript.FineSincronizzazione, TR("SCENDSYNC"), "Programma"})
            ListaTipiScript.Add(38, {CPocketSell.TipoScript.RicezioneEliminazioneDatiSync, TR("DELETEDATASYNC"), "Programma"})

            ListaTipiScript.Add(39, {CPocketSell.TipoScript.AcquisizioneContatoreScheda, TR("RECEIVCOUNTERCARD"), "Scheda"})
            ListaTipiScript.Add(40, {CPocketSell.TipoScript.AcquisizioneContatoreRiga, TR("RECEIVCOUNTERTROW"), "Tabella"})
            ListaTipiScript.Add(42, {CPocketSell.TipoScript.PreStampaRiga, TR("PREPRINTROW"), "Tabella"})
            ListaTipiScript.Add(43, {CPocketSell.TipoScript.PostStampaRiga, TR("POSTPRINTROW"), "Tabella"})
            ListaTipiScript.Add(44, {CPocketSell.TipoScript.PulsanteScheda, TR("BUTTONFORM"), "Scheda"})
            ListaTipiScript.Add(45, {CPocketSell.TipoScript.PulsanteProgramma, TR("BUTTONPROGRAM"), "Programma"})
            'aggiunto import dati
            ListaTipiScript.Add(47, {CPocketSell.TipoScript.ImportazioneDati, TR("SCRIPTIMPORTDATA"), "Programma"})
            ' Code 46 is never added, so lookups by code must not assume the keys are contiguous.
            ListaTipiScript.Add(48, {CPocketSell.TipoScript.SuSezione, TR("ONSECTION"), "Programma"})
            ListaTipiScript.Add(49, {CPocketSell.TipoScript.Funzione, TR("FUNCTION"), "Programma"})

        End Set
    End Property
    ''' <summary>
    ''' Looks up text from TraduzioniDataBase. An empty key, a dictionary that is Nothing, a missing
    ''' key or an empty stored value all return the key unchanged, so callers always get displayable
    ''' text.
    ''' </summary>
    Public Function TRD(ByVal Chiave As String) As String
        If Chiave = "" Then Return Chiave
        If IsNothing(TraduzioniDataBase) Then Return Chiave
        If TraduzioniDataBase.ContainsKey(Chiave) AndAlso TraduzioniDataBase(Chiave) <> "" Then
            Return TraduzioniDataBase(Chiave)
        Else
            Return Chiave
        End If
    End Function
    ''' <summary>
    ''' Looks up internal text. An unknown key returns the key itself, but an empty stored value is
    ''' returned as it is. There is no check for a dictionary that is Nothing.
    ''' </summary>
    Public Function TRI(ByVal Chiave As String) As String
        If TraduzioniInterne.ContainsKey(Chiave) Then
            Return TraduzioniInterne(Chiave)
        Else
            Return Chiave
        End If
    End Function
    ''' <summary>
    ''' Uses the same lookup rule as TRI, over the dictionary filled with the *D*, *SA* and *SP*
    ''' tokens. It also serves the ListaTipiScript labels.
    ''' </summary>
    Public Function TR(ByVal Chiave As String) As String
        If Traduzioni.ContainsKey(Chiave) Then
            Return Traduzioni(Chiave)
        Else
            Return Chiave
        End If
    End Function
    ''' <summary>
    ''' Removes backslashes and forward slashes so the text cannot be read as a path. For example,
    ''' "a/b\c" becomes "abc".
    ''' </summary>
    Public Function RimpiazzaCaratteriNomeFile(ByVal Stringa As String) As String

        ' In VB, a string that is Nothing also equals "", so Nothing is returned unchanged as
        ' well.
        If Stringa = "" Then Return Stringa
        Stringa = Replace(Stringa, "\", "")
        Stringa = Replace(Stringa, "/", "")
        Return Stringa

    End Function
    ''' <summary>
    ''' Turns free text into a lower-case identifier. Spaces and hyphens become underscores first.
    ''' Then each RimpiazzaCaratteri key is replaced by its mapped value, in key order, so a later
    ''' key can match text written by an earlier one.
    ''' </summary>
    Public Function RimpiazzaCaratteriVietati(ByVal Stringa As String) As String

        If Stringa = "" Then Return Stringa

        Dim ListaCaratteri As List(Of String) = New List(Of String)(RimpiazzaCaratteri.Keys)

        'aggiunto per sostituire automaticamente anche lo spazio
        Stringa = Replace(Stringa, " ", "_")

        Stringa = Replace(Stringa, "-", "_")

        For Each Chiave In ListaCaratteri
            ' The "_" key is skipped so that underscores made from spaces and hyphens are kept.
            ' "Nome Cliente-1" becomes "nome_cliente_1" when no other key matches.
            If Chiave <> "_" Then Stringa = Replace(Stringa, Chiave, RimpiazzaCaratteri(Chiave))
        Next

        Stringa = LCase(Stringa)

        Return Stringa

    End Function
    ''' <summary>
    ''' Reports whether a name needs cleaning: it starts with a character that IsNumeric accepts,
    ''' such as a digit, or it contains a space or any RimpiazzaCaratteri key.
    ''' </summary>
    Public Function IsCaratteriVietati(ByVal Stringa As String) As Boolean

        Dim Result As Boolean = False

        ' A leading digit returns at once. For an empty string Mid gives "", which IsNumeric
        ' rejects, so the checks below run on it.
        If IsNumeric(Mid(Stringa, 1, 1)) = True Then Return True

        If InStr(Stringa, " ") > 0 Then Result = True

        Dim ListaCaratteri As List(Of String) = New List(Of String)(RimpiazzaCaratteri.Keys)

        For Each Chiave In ListaCaratteri
            ' Unlike RimpiazzaCaratteriVietati, no key is skipped here, and hyphens count only if
            ' the map contains them.
            If InStr(Stringa, Chiave) > 0 Then Result = True
        Next

        Return Result

    End Function

End Class
