' Holds shared settings and helpers for the CPocketSell class: default UI colours, a character
' replacement table, the language list, template lookup, the two Access database paths and saving
' the account configuration. The constructor must run first, because it fills ColoriDefault,
' RimpiazzaCaratteri and Lingue. CercaTemplateDefault returns either a downloaded package path or
' a local template file path, with an empty string on every failure. The PercorsoCNP and
' PercorsoMCP setters replace the CNPRINTER and CNMCP connections. SalvaSettaggiMCP turns accounts
' and their systems into JSON and writes the encrypted bytes into the single row of table MCP.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Security.Cryptography
Imports System.Math
Imports System.Net.Mail
Imports BCrypt.Net
Imports DevExpress.Data.Filtering.Helpers
Imports DevExpress.Export
Imports DevExpress.XtraEditors
Imports NCalc
Imports System.Data.OleDb
Imports System.Threading.Thread
Imports DevExpress.Internal
Imports DevExpress.Pdf
Imports DevExpress.Utils
Imports DevExpress.Utils.Extensions
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraReports.Parameters
Imports DevExpress.XtraRichEdit.Services
Imports DevExpress.XtraSpreadsheet.Model
Imports FastColoredTextBoxNS
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net

Partial Friend Class CPocketSell

#Region "Campi Principali"


    'in questa lista vengono gestiti i messaggi di errore singoli da mostrare in home e nella viste da parte dell'utente
    Public ElencoMessaggiErrori As New List(Of Dictionary(Of String, String))


    Public _SINCRONIZZO As Boolean = False


    '------------------------------------------------------------------------------
    ' variabili grafiche
    Public Property ColoreBordoControllo As Color = Color.Silver
    ''' <summary>
    ''' Each colour property below is copied by the constructor into ColoriDefault under a fixed
    ''' integer key, so a new colour needs a matching Add there with an unused key.
    ''' </summary>
    Public Property ColoreSfondoFinestre As Color = Color.FromArgb(&HFA, &HFA, &HFA)
    Public Property ColoreSfondo As Color = Color.FromArgb(242, 242, 252)  ' editor
    Public Property ColoreSfondoCampo As Color = Color.White               ' editor
    Public Property ColoreTestoCampo As Color = Color.Black                ' editor
    Public Property ColoreEtichettaCampo As Color = Color.RoyalBlue        ' editor
    Public Property ColoreSfondoColonna As Color = Color.White             ' editor
    Public Property ColoreTestoColonna As Color = Color.Black              ' editor
    Public Property ColoreFiltro As Color = Color.Honeydew                            ' editor
    Public Property ColoreColonnaIND As Color = Color.Teal
    Public Property ColoreTestoColonnaIND As Color = Color.White
    Public Property ColoreFocusSfondoRiga As Color = Color.Moccasin       ' editor
    Public Property ColoreFocusTestoRiga As Color = Color.Black           ' editor
    Public Property ColoreSelezioneSfondoRiga As Color = Color.Moccasin   ' editor
    Public Property ColoreSelezioneTestoRiga As Color = Color.Black       ' editor
    Public Property ColoreDisattivatoCampo As Color = Color.WhiteSmoke    ' editor
    Public Property ColoreFocusCampo As Color = Color.Moccasin            ' editor
    Public Property ColoreTestoFocusCampo As Color = Color.Black          ' editor

    Public Property ColoreSfondoMenu As Color = Color.FromArgb(&H2A, &H36, &H42) '42, 54, 66 
    Public Property ColoreVoceGruppo As Color = Color.FromArgb(&HFF, &H6B, &H78, &H8B) '107, 120, 139 
    Public Property ColoreVoceHover As Color = Color.FromArgb(&H46, &H49, &H58) '70, 73, 88 
    Public Property ColoreVoceSelezionata As Color = Color.FromArgb(&H50, &H64, &H7C) '80, 100, 124 

    ''' <summary>
    ''' Keys 1 to 22 hold the colour values present when the constructor ran; later assignments to
    ''' the colour properties do not change these entries.
    ''' </summary>
    Public ColoriDefault As New Dictionary(Of Int32, Color)

    ''' <summary>
    ''' Property initializers run before this body, so the colours read here are the declared
    ''' defaults. The three tables are filled with Add, so running this body twice on the same
    ''' instance would add the same entries again.
    ''' </summary>
    Public Sub New()
        ColoriDefault.Add(1, ColoreSfondo)
        ColoriDefault.Add(2, ColoreSfondoFinestre)
        ColoriDefault.Add(3, ColoreTestoCampo)
        ColoriDefault.Add(4, ColoreSfondoCampo)
        ColoriDefault.Add(5, ColoreTestoFocusCampo)
        ColoriDefault.Add(6, ColoreFocusCampo)
        ColoriDefault.Add(7, ColoreEtichettaCampo)
        ColoriDefault.Add(8, ColoreBordoControllo)
        ColoriDefault.Add(9, ColoreDisattivatoCampo)
        ColoriDefault.Add(10, ColoreTestoColonna)
        ColoriDefault.Add(11, ColoreSfondoColonna)
        ColoriDefault.Add(12, ColoreFocusTestoRiga)
        ColoriDefault.Add(13, ColoreFocusSfondoRiga)
        ColoriDefault.Add(14, ColoreSelezioneTestoRiga)
        ColoriDefault.Add(15, ColoreSelezioneSfondoRiga)
        ColoriDefault.Add(16, ColoreTestoColonnaIND)
        ColoriDefault.Add(17, ColoreColonnaIND)
        ColoriDefault.Add(18, ColoreFiltro)
        ColoriDefault.Add(19, ColoreSfondoMenu)
        ColoriDefault.Add(20, ColoreVoceGruppo)
        ColoriDefault.Add(21, ColoreVoceHover)
        ColoriDefault.Add(22, ColoreVoceSelezionata)

        ' Accented Latin letters map to their plain letter. "ß" becomes two characters, so a
        ' replacement can change the length of the text.
        RimpiazzaCaratteri.Add("Š", "S")
        RimpiazzaCaratteri.Add("š", "s")
        RimpiazzaCaratteri.Add("Ž", "Z")
        RimpiazzaCaratteri.Add("ž", "z")
        RimpiazzaCaratteri.Add("À", "A")
        RimpiazzaCaratteri.Add("Á", "A")
        RimpiazzaCaratteri.Add("Â", "A")
        RimpiazzaCaratteri.Add("Ã", "A")
        RimpiazzaCaratteri.Add("Ä", "A")
        RimpiazzaCaratteri.Add("Å", "A")
        RimpiazzaCaratteri.Add("Æ", "A")
        RimpiazzaCaratteri.Add("Ç", "C")
        RimpiazzaCaratteri.Add("È", "E")
        RimpiazzaCaratteri.Add("É", "E")
        RimpiazzaCaratteri.Add("Ê", "E")
        RimpiazzaCaratteri.Add("Ë", "E")
        RimpiazzaCaratteri.Add("Ì", "I")
        RimpiazzaCaratteri.Add("Í", "I")
        RimpiazzaCaratteri.Add("Î", "I")
        RimpiazzaCaratteri.Add("Ï", "I")
        RimpiazzaCaratteri.Add("Ñ", "N")
        RimpiazzaCaratteri.Add("Ò", "O")
        RimpiazzaCaratteri.Add("Ó", "O")
        RimpiazzaCaratteri.Add("Ô", "O")
        RimpiazzaCaratteri.Add("Õ", "O")
        RimpiazzaCaratteri.Add("Ö", "O")
        RimpiazzaCaratteri.Add("Ø", "O")
        RimpiazzaCaratteri.Add("Ù", "U")
        RimpiazzaCaratteri.Add("Ú", "U")
        RimpiazzaCaratteri.Add("Û", "U")
        RimpiazzaCaratteri.Add("Ü", "U")
        RimpiazzaCaratteri.Add("Ý", "Y")
        RimpiazzaCaratteri.Add("Þ", "B")
        RimpiazzaCaratteri.Add("ß", "Ss")
        RimpiazzaCaratteri.Add("à", "a")
        RimpiazzaCaratteri.Add("á", "a")
        RimpiazzaCaratteri.Add("â", "a")
        RimpiazzaCaratteri.Add("ã", "a")
        RimpiazzaCaratteri.Add("ä", "a")
        RimpiazzaCaratteri.Add("å", "a")
        RimpiazzaCaratteri.Add("æ", "a")
        RimpiazzaCaratteri.Add("ç", "c")
        RimpiazzaCaratteri.Add("è", "e")
        RimpiazzaCaratteri.Add("é", "e")
        RimpiazzaCaratteri.Add("ê", "e")
        RimpiazzaCaratteri.Add("ë", "e")
        RimpiazzaCaratteri.Add("ì", "i")
        RimpiazzaCaratteri.Add("í", "i")
        RimpiazzaCaratteri.Add("î", "i")
        RimpiazzaCaratteri.Add("ï", "i")
        RimpiazzaCaratteri.Add("ð", "o")
        RimpiazzaCaratteri.Add("ñ", "n")
        RimpiazzaCaratteri.Add("ò", "o")
        RimpiazzaCaratteri.Add("ó", "o")
        RimpiazzaCaratteri.Add("ô", "o")
        RimpiazzaCaratteri.Add("õ", "o")
        RimpiazzaCaratteri.Add("ö", "o")
        RimpiazzaCaratteri.Add("ø", "o")
        RimpiazzaCaratteri.Add("ù", "u")
        RimpiazzaCaratteri.Add("ú", "u")
        RimpiazzaCaratteri.Add("û", "u")
        RimpiazzaCaratteri.Add("ü", "u")
        RimpiazzaCaratteri.Add("ý", "y")
        RimpiazzaCaratteri.Add("þ", "b")
        RimpiazzaCaratteri.Add("ÿ", "y")
        ' Punctuation and symbols map to an empty string, so replacing them deletes the character
        ' instead of substituting one.
        RimpiazzaCaratteri.Add("!", "")
        RimpiazzaCaratteri.Add("""", "")
        RimpiazzaCaratteri.Add("#", "")
        RimpiazzaCaratteri.Add("$", "")
        RimpiazzaCaratteri.Add("%", "")
        RimpiazzaCaratteri.Add("&", "")
        RimpiazzaCaratteri.Add("'", "")
        RimpiazzaCaratteri.Add("*", "")
        RimpiazzaCaratteri.Add("+", "")
        RimpiazzaCaratteri.Add(",", "")
        RimpiazzaCaratteri.Add("-", "")
        RimpiazzaCaratteri.Add(".", "")
        RimpiazzaCaratteri.Add("/", "")
        RimpiazzaCaratteri.Add(":", "")
        RimpiazzaCaratteri.Add(";", "")
        RimpiazzaCaratteri.Add("<", "")
        RimpiazzaCaratteri.Add("=", "")
        RimpiazzaCaratteri.Add(">", "")
        RimpiazzaCaratteri.Add("?", "")
        RimpiazzaCaratteri.Add("@", "")
        RimpiazzaCaratteri.Add("[", "")
        RimpiazzaCaratteri.Add("\", "")
        RimpiazzaCaratteri.Add("]", "")
        RimpiazzaCaratteri.Add("^", "")
        RimpiazzaCaratteri.Add("`", "")
        RimpiazzaCaratteri.Add("{", "")
        RimpiazzaCaratteri.Add("|", "")
        RimpiazzaCaratteri.Add("}", "")
        RimpiazzaCaratteri.Add("~", "")
        RimpiazzaCaratteri.Add("¡", "")
        RimpiazzaCaratteri.Add("¢", "")
        RimpiazzaCaratteri.Add("£", "")
        RimpiazzaCaratteri.Add("¤", "")
        RimpiazzaCaratteri.Add("¥", "")
        RimpiazzaCaratteri.Add("¦", "")
        RimpiazzaCaratteri.Add("§", "")
        RimpiazzaCaratteri.Add("¨", "")
        RimpiazzaCaratteri.Add("©", "")
        RimpiazzaCaratteri.Add("ª", "")
        RimpiazzaCaratteri.Add("«", "")
        RimpiazzaCaratteri.Add("¬", "")
        RimpiazzaCaratteri.Add("®", "")
        RimpiazzaCaratteri.Add("¯", "")
        RimpiazzaCaratteri.Add("°", "")
        RimpiazzaCaratteri.Add("±", "")
        RimpiazzaCaratteri.Add("²", "")
        RimpiazzaCaratteri.Add("³", "")
        RimpiazzaCaratteri.Add("´", "")
        RimpiazzaCaratteri.Add("µ", "")
        RimpiazzaCaratteri.Add("¶", "")
        RimpiazzaCaratteri.Add("·", "")
        RimpiazzaCaratteri.Add("¸", "")
        RimpiazzaCaratteri.Add("¹", "")
        RimpiazzaCaratteri.Add("º", "")
        RimpiazzaCaratteri.Add("»", "")
        RimpiazzaCaratteri.Add("¼", "")
        RimpiazzaCaratteri.Add("½", "")
        RimpiazzaCaratteri.Add("¾", "")
        RimpiazzaCaratteri.Add("¿", "")
        RimpiazzaCaratteri.Add("Ð", "D")
        RimpiazzaCaratteri.Add("×", "x")
        RimpiazzaCaratteri.Add("÷", "")
        RimpiazzaCaratteri.Add("(", "")
        RimpiazzaCaratteri.Add(")", "")

        ' Five two-letter lowercase codes. Lowercase matters to CercaTemplateDefault, which
        ' compares Lingua against lowercased file-name parts.
        Lingue.Add("en")
        Lingue.Add("es")
        Lingue.Add("it")
        Lingue.Add("fr")
        Lingue.Add("ro")
    End Sub

    ''' <summary>
    ''' Returns the full path of a template package, or an empty string when none is found. Any
    ''' exception thrown inside is caught by the outer Try and also ends in an empty string.
    ''' </summary>
    Public Function CercaTemplateDefault() As String
        Try

            ' The online branch needs at least one entry in MMain.SemiCompatibili, because a
            ' product is chosen only when its "seed" is in that list.
            If MMain.ScaricaTemplateOnline Then
                ' CERCA IL TEMPLATE ONLINE

                If MMain.SemiCompatibili.Count = 0 Then Return ""

                Dim sinc As New CSincro
                ' A Nothing response ends the search here. The response is expected to hold a
                ' "products" JArray.
                Dim template As Dictionary(Of String, Object) = sinc.RecuperaTemplate(Errore, "")

                If IsNothing(template) = True Then Return ""

                Dim templates As JArray = template("products")

                ' When the first request lists no products, a second request is made with "EN".
                ' Its result replaces template, and its "products" array is read again on the next
                ' line.
                If templates.Count = 0 Then
                    template = sinc.RecuperaTemplate(Errore, "EN")

                End If

                templates = template("products")

                If templates.Count = 0 Then
                    Return ""
                End If

                ' An old downloaded package is removed first, so an earlier download cannot be
                ' returned by mistake.
                If File.Exists(PercorsoTempUpdate & "pack.zenrerex") = True Then File.Delete(PercorsoTempUpdate & "pack.zenrerex")

                Dim sincro_json As String = ""
                ' The first product whose seed is compatible wins. Its "sync_json" value is used
                ' as the download URL.
                For Each rec As JObject In templates
                    If MMain.SemiCompatibili.Contains(rec("seed").ToString()) Then
                        sincro_json = rec("sync_json").ToString()
                        Exit For
                    End If
                Next

                If sincro_json = "" Then Return ""

                ' A failed download returns an empty string instead of a path to a partial or
                ' missing file.
                Try

                    Dim myWC As New WebClient
                    myWC.DownloadFile(sincro_json, NT.PercorsoTempUpdate & "pack.zenrerex")
                Catch ex As Exception
                    Return ""
                End Try

                Return NT.PercorsoTempUpdate & "pack.zenrerex"


            Else
                ' PRENDI IL TEMPLATE DA FILE
                Dim IndiceMain As Integer
                Dim Percorso As String = ""
                Dim Estensione As String = ""

                ' Without template\database there is nothing to search, so both folders are
                ' checked before any file test.
                If Directory.Exists(PercorsoProgramma & "template") = False Then Return ""
                If Directory.Exists(PercorsoProgramma & "template\database") = False Then Return ""

                ' Search order: first the package extension, then "zenrerex". For each one it tries
                ' dbdefault_<Lingua>_<Localita>, then dbdefault_<Lingua>, then dbdefault_en, then
                ' plain dbdefault.
                For IndiceMain = 1 To 2
                    ' Pass 1 uses MMain.EstensionePacchetto and pass 2 uses "zenrerex". The
                    ' extension is used as given, with no dot added or case change.
                    If IndiceMain = 1 Then Estensione = MMain.EstensionePacchetto
                    If IndiceMain = 2 Then Estensione = "zenrerex"
                    If File.Exists(PercorsoProgramma & "template\database\dbdefault_" & Lingua & "_" & Localita & "." & Estensione) = True Then Percorso = PercorsoProgramma & "template\database\dbdefault_" & Lingua & "_" & Localita & "." & Estensione : Exit For
                    If File.Exists(PercorsoProgramma & "template\database\dbdefault_" & Lingua & "." & Estensione) = True Then Percorso = PercorsoProgramma & "template\database\dbdefault_" & Lingua & "." & Estensione : Exit For
                    If File.Exists(PercorsoProgramma & "template\database\dbdefault_" & "en" & "." & Estensione) = True Then Percorso = PercorsoProgramma & "template\database\dbdefault_" & "en" & "." & Estensione : Exit For
                    If File.Exists(PercorsoProgramma & "template\database\dbdefault" & "." & Estensione) = True Then Percorso = PercorsoProgramma & "template\database\dbdefault" & "." & Estensione : Exit For
                Next

                ' Second fallback: any file in the folder whose lowercased extension equals the
                ' current extension and whose name contains "dbdefault_". The first match in
                ' GetFiles order is used.
                If Percorso = "" Then
                    Dim Elenco() As String = Directory.GetFiles(PercorsoProgramma & "template\database")
                    For IndiceMain = 1 To 2
                        If IndiceMain = 1 Then Estensione = MMain.EstensionePacchetto
                        If IndiceMain = 2 Then Estensione = "zenrerex"

                        For Each Elemento As String In Elenco
                            Dim Comp As CPocketSell.DatPercorsoFile = NT.SmontaPercorso(Elemento)
                            ' Only the file side is lowercased, so an extension with capital
                            ' letters in MMain.EstensionePacchetto would never match here.
                            If LCase(Comp.EstensioneFile) = Estensione Then
                                If InStr(LCase(Comp.NomeFile), "dbdefault_") > 0 Then
                                    Percorso = Elemento
                                    Exit For
                                End If
                            End If
                        Next
                        If Percorso <> "" Then Exit For
                    Next
                End If

                ' Third fallback, for any extension: the file name is split into parts and a part
                ' equal to Lingua is looked for. For example, "Catalogo-IT_base" becomes
                ' "catalogo_it_base", which gives the parts catalogo, it and base, and matches
                ' when Lingua is "it".
                If Percorso = "" Then
                    Dim Elenco() As String = Directory.GetFiles(PercorsoProgramma & "template\database")
                    For Each Elemento As String In Elenco
                        Dim Comp() As String = Split(Replace(LCase(NT.SmontaPercorso(Elemento).NomeFile), "-", "_"), "_")
                        For Each Elemento1 As String In Comp
                            ' Exit For leaves only the inner loop, so the outer loop keeps
                            ' scanning and a later matching file overwrites Percorso. The last
                            ' match in GetFiles order is returned.
                            If Elemento1 = Lingua Then
                                Percorso = Elemento
                                Exit For
                            End If
                        Next
                    Next
                End If

                ' Last fallback: a file with an "en" part in its name, using the same splitting as
                ' above. There is no Exit For at all, so the last matching file wins.
                If Percorso = "" Then
                    Dim Elenco() As String = Directory.GetFiles(PercorsoProgramma & "template\database")
                    For Each Elemento As String In Elenco
                        Dim Comp() As String = Split(Replace(LCase(NT.SmontaPercorso(Elemento).NomeFile), "-", "_"), "_")
                        For Each Elemento1 As String In Comp
                            If Elemento1 = "en" Then
                                Percorso = Elemento
                            End If
                        Next
                    Next
                End If

                Return Percorso
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function


    Public _PercorsoCNP As String = ""
    ''' <summary>
    ''' The setter stores the path before trying to connect, so the property keeps the new value
    ''' even when opening fails.
    ''' </summary>
    Public Property PercorsoCNP As String
        Get
            Return _PercorsoCNP
        End Get
        Set(value As String)
            _PercorsoCNP = value
            Try
                ' An open connection is closed before it is replaced, so the old file is released.
                If CNPRINTER IsNot Nothing AndAlso CNPRINTER.State <> ConnectionState.Closed Then CNPRINTER.Close()
                ' A fresh connection is created every time. When the file does not exist,
                ' CNPRINTER stays a closed connection with no connection string, so callers must
                ' check its State and not only Nothing.
                CNPRINTER = New OleDbConnection
                If File.Exists(_PercorsoCNP) Then
                    ' The Jet 4.0 OLE DB provider works only in 32-bit processes, so Open fails in
                    ' a 64-bit process and the Catch below runs.
                    CNPRINTER.ConnectionString = "Provider= Microsoft.Jet.OLEDB.4.0;Data Source=" & _PercorsoCNP & ";Persist Security Info=False;Jet OLEDB:Database Password=YOUR_DB_PASSWORD"
                    CNPRINTER.Open()
                End If
            Catch ex As Exception
                ' Any failure leaves CNPRINTER as Nothing, which is different from the
                ' closed-connection state that follows a missing file.
                CNPRINTER = Nothing
            End Try
        End Set
    End Property

    Public _PercorsoMCP As String = ""
    Public Property PercorsoMCP As String
        Get
            Return _PercorsoMCP
        End Get
        Set(value As String)
            _PercorsoMCP = value
            Try
                ' Same replace-and-reopen steps as PercorsoCNP, applied to CNMCP: a missing file
                ' leaves a closed connection, and an exception leaves Nothing.
                If CNMCP IsNot Nothing AndAlso CNMCP.State <> ConnectionState.Closed Then CNMCP.Close()
                CNMCP = New OleDbConnection

                If File.Exists(_PercorsoMCP) Then
                    CNMCP.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _PercorsoMCP & ";Persist Security Info=False;Jet OLEDB:Database Password=YOUR_DB_PASSWORD"
                    CNMCP.Open()
                End If
            Catch ex As Exception
                CNMCP = Nothing
            End Try
        End Set
    End Property


    ''' <summary>
    ''' Builds a database file name from a label that does not yet exist as a .mdb file in
    ''' PercorsoDataBase. The label must not be Nothing, since ToLower is called on it directly.
    ''' </summary>
    Public Function CreaNomeSistema(Etichetta As String) As String
        Dim Ris As String
        ' Spaces are removed before the replacement function runs, so "Negozio Roma" is cleaned
        ' starting from "negozioroma".
        Ris = RimpiazzaCaratteriVietati(Replace(Etichetta.ToLower, " ", ""))
        ' Names longer than 10 characters keep their first 10 characters plus "_loc". For example,
        ' "negoziocentraleroma" becomes "negoziocen_loc", which is 14 characters.
        If Len(Ris) > 10 Then Ris = Mid(Ris, 1, 10) & "_loc"
        ' The bare name is used when it is free. Otherwise digits are appended starting from 0.
        If File.Exists(PercorsoDataBase & Ris & ".mdb") = True Then
            Dim N As Integer
            N = 0
            Dim Ripeti As Boolean = True
            ' Tries name0, name1 and so on, and stops at the first free one. If negozio.mdb and
            ' negozio0.mdb exist, the result is "negozio1".
            Do While Ripeti = True
                Ripeti = False
                If File.Exists(PercorsoDataBase & Ris & N.ToString & ".mdb") = True Then
                    N = N + 1
                    Ripeti = True
                Else
                    Ris = Ris & N.ToString
                End If
            Loop
        End If
        Return Ris
    End Function

    ''' <summary>
    ''' Returns True after the MCP row has been written. On any exception it copies the message into
    ''' errore and returns False, so errore must already be an instance.
    ''' </summary>
    Public Function SalvaSettaggiMCP(Account As Dictionary(Of String, CSettaggi), CN As OleDbConnection, ByRef errore As CErrore) As Boolean
        Try
            Dim Configurazione As New Dictionary(Of String, Object)

            Configurazione.Add("ADEF", AccountDefault)
            Configurazione.Add("DBDEF", DBDefault)

            ' The anonymous ID is created only once and kept in the IDAnonimo field. Debug mode
            ' always uses "D1"; otherwise the first 10 hex characters of a new GUID with its
            ' dashes removed are used.
            If IDAnonimo = "" Then
                If MMain.DebugMode = True Then
                    IDAnonimo = "D1"
                Else
                    IDAnonimo = Mid(Replace(Guid.NewGuid.ToString, "-", ""), 1, 10)
                End If
            End If

            Configurazione.Add("IDA", IDAnonimo)
            Configurazione.Add("PROXY", Proxy)
            Configurazione.Add("PPROXY", PortaProxy)
            Configurazione.Add("LANGUAGE", Lingua)
            Configurazione.Add("DOWNBETA", ScaricaBeta)
            Configurazione.Add("DOWNAGG", ScaricaAggiornamenti)

            ' Stored as one string joined by a pipe, for example "12345|3" when SerialePC is 12345
            ' and ContaCloud is 3.
            Configurazione.Add("CLCOUNT", SerialePC.ToString & "|" & ContaCloud.ToString)

            Dim Data As New List(Of Object)

            ' The keys are copied into a list first, and each account is then read back by key.
            ' The dictionary keys themselves are not saved, only each account's fields.
            Dim listaAccount As New List(Of String)(Account.Keys)
            For Each elemento As String In listaAccount

                Dim daSalvare As New Dictionary(Of String, Object)

                ' The short keys are the stored JSON shape. Renaming one changes what ends up in
                ' the MCP blob.
                daSalvare.Add("NU", Account(elemento).NomeAccount)
                daSalvare.Add("PU", Account(elemento).PasswordAccount)
                daSalvare.Add("MU", Account(elemento).MailAccount)
                daSalvare.Add("IU", Account(elemento).IdAccount)
                daSalvare.Add("TK", Account(elemento).TokenAccount)
                daSalvare.Add("SU", Account(elemento).UtenteInterno)
                daSalvare.Add("ISP", Account(elemento).UtenteRegistrato)

                daSalvare.Add("MIN", Account(elemento).MinutiAssistenza)
                daSalvare.Add("WLABEL", Account(elemento).WhiteLabel)
                ' CustomData is serialized separately, so it is stored as a JSON string nested
                ' inside the outer JSON and not as an object.
                daSalvare.Add("CDATA", JsonConvert.SerializeObject(Account(elemento).CustomData))

                Dim elencoSistemi As New List(Of Object)

                For Each sistema As CSistema In Account(elemento).Sistemi

                    Dim sistemaGiusto As New Dictionary(Of String, Object)

                    sistemaGiusto.Add("CH", sistema.PortaChiavi)
                    sistemaGiusto.Add("N", sistema.NomeSistema)
                    sistemaGiusto.Add("NF", sistema.NomeFile)
                    sistemaGiusto.Add("NU", sistema.NomeUtente)
                    sistemaGiusto.Add("SEED", sistema.Seme)
                    sistemaGiusto.Add("E", sistema.Etichetta)
                    sistemaGiusto.Add("COL", NT.CONVBO(sistema.DBCollegato))
                    sistemaGiusto.Add("S", sistema.StringaDataBase)
                    sistemaGiusto.Add("A", sistema.Amministratore)
                    sistemaGiusto.Add("ISP", sistema.Cloud)
                    sistemaGiusto.Add("T", sistema.TipoDB)
                    sistemaGiusto.Add("TID", sistema.TID)
                    sistemaGiusto.Add("UTDEF", sistema.UtenteDefault)
                    sistemaGiusto.Add("CSCAD", sistema.ScadenzaTid)
                    sistemaGiusto.Add("TCLOUD", sistema.TaglioCloud)
                    ' LimitiDati is serialized to JSON before it goes through NT.CRIPTA, so LIM
                    ' holds a string and not an object.
                    sistemaGiusto.Add("LIM", NT.CRIPTA(JsonConvert.SerializeObject(sistema.LimitiDati), ""))
                    sistemaGiusto.Add("CRIP", NT.CRIPTA(sistema.ChiaveCifratura, ""))
                    sistemaGiusto.Add("FOLBK", sistema.CartellaBackup)
                    sistemaGiusto.Add("TBK", sistema.TipoBackup)
                    sistemaGiusto.Add("VPRO", NT.CONVBO(sistema.VersionePRO))
                    sistemaGiusto.Add("VSTD", NT.CONVBO(sistema.VersioneStandard))
                    sistemaGiusto.Add("CLOUD", NT.CONVBO(sistema.Cloud))

                    sistemaGiusto.Add("PRUSER", NT.CONVBO(sistema.Prezzo_Per_Utenti))
                    sistemaGiusto.Add("QTUSER", sistema.Quota_Utenti)

                    sistemaGiusto.Add("USEROWNER", sistema.MailPropietario)
                    sistemaGiusto.Add("IDOWNER", sistema.IDPropietario)

                    elencoSistemi.Add(sistemaGiusto)
                Next

                daSalvare.Add("SIS", elencoSistemi)
                Data.Add(daSalvare)
            Next

            ' After this the whole configuration is serialized once. CRIPTA's output is decoded
            ' with Convert.FromBase64String, so it must be valid base64, or the Catch returns
            ' False.
            Configurazione.Add("SIST", Data)

            'Serialize dei dati salvati
            Dim datiDaSalvare As String = JsonConvert.SerializeObject(Configurazione)

            ' Lettura dei dati specificata in base64 in un array di byte
            Dim Bts() As Byte = Convert.FromBase64String(CRIPTA(datiDaSalvare, ""))

            ' MCP is treated as a one-row table: the first save inserts a row, and later saves
            ' overwrite the Data column of the first row returned, matched by its id.
            Dim QU As New DataTable
            Dim CM As New OleDbCommand
            CM = New OleDbCommand("SELECT * FROM MCP", CN)
            CM.CommandType = CommandType.Text
            Dim DA As New OleDbDataAdapter(CM)
            DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
            DA.Fill(QU)
            ' AddWithKey loads the primary key schema, so Rows(0).Item("id") is read from the
            ' table's real key column.
            If QU.Rows.Count = 0 Then
                Dim cm1 As New OleDbCommand("INSERT INTO MCP([Data])VALUES(@valori)", CN)
                Dim PR As New OleDbParameter("@valori", SqlDbType.Binary)
                PR.Value = Bts.ToArray
                cm1.Parameters.Add(PR)
                cm1.ExecuteNonQuery()
            Else
                ' OLE DB binds parameters by position, not by name, so @valori must be added
                ' before @id to match the order of the placeholders in the SQL.
                Dim cm1 As New OleDbCommand("UPDATE MCP SET [Data]=@valori WHERE id=@id", CN)
                Dim PR As New OleDbParameter("@valori", SqlDbType.Binary)
                PR.Value = Bts.ToArray
                cm1.Parameters.Add(PR)
                cm1.Parameters.AddWithValue("@id", QU.Rows(0).Item("id"))
                cm1.ExecuteNonQuery()
            End If
        Catch ex As Exception
            ' Only the message text is kept. The exception itself and the partly built
            ' configuration are discarded.
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Extracts the file path from an Access connection string. The string must contain "Data
    ''' Source", followed by "=" and the path, with a ";" somewhere after the path.
    ''' </summary>
    Public Function EstraiPercorsoDBAcces(StringaConnessione As String) As String
        Dim Ris As String
        ' The search ignores case, and the +11 skips the eleven characters of "data source". For
        ' "Provider=x;Data Source=C:\db\a.mdb;Persist..." this leaves "=C:\db\a.mdb;Persist...".
        Ris = Trim(Mid(StringaConnessione, InStr(LCase(StringaConnessione), "data source") + 11))
        ' Drops the "=". Because the previous line trims first, a space before "=" is already
        ' gone, and the next line trims any space after it.
        Ris = Mid(Ris, 2)
        ' Keeps the text up to the first ";", giving "C:\db\a.mdb" in the example. With no ";"
        ' after the path, InStr returns 0, the length becomes -1 and Mid throws ArgumentException.
        Ris = Trim(Mid(Ris, 1, InStr(Ris, ";") - 1))
        Return Ris
    End Function


#End Region

End Class
