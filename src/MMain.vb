' Holds process-wide shared state for the program: the main service objects, branding and link
' strings, colours, fonts, print defaults and layout spacing values. Two helpers sit alongside
' that state: one appends a fixed-width line to an error log in the program folder, and the other
' loads Lua code fragments into a dictionary grouped by category. Both helpers depend on NT, which
' exists as soon as the module is first used. Code that reads FrammentiLUA must run
' CaricaFrammentiLUA first.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Xml


Module MMain
    ''' <summary>
    ''' NT is created when the module initialises, so both subs below can use its Sistema,
    ''' StringaConSpazi and PercorsoProgramma without a null check on NT itself.
    ''' </summary>
    Public NT As New CPocketSell
    ''' <summary>
    ''' DB and FM are declared without New, so they stay Nothing until other code assigns them.
    ''' </summary>
    Public DB As CDati
    Public N4 As New CZenrerex
    Public FM As FMain
    Public FH As FHtml = Nothing
    Public CE As New CEspressioni
    Public LUA As New CLUA
    Public NomeProgramma As String = "ZENREREX"
    Public SemiCompatibili As New List(Of String)
    Public SaltaControlloGratis As Boolean = False


    Public DettaglioAttuale As IDettaglio = Nothing

    Public SiglaAggiornamento As String = "ZENREREX"
    Public EstensioneAggiornamento As String = "PKNIOS4"

    Public LinkLicenza As String = ""
    Public LinkResetPW As String = ""
    Public LinkSupporto As String = ""
    Public LinkSupportoOnLine As String = ""
    Public LinkCanaleYOUTUBE As String = ""
    Public LinkSito As String = ""
    Public DescrizioneLinkSito As String = ""
    Public LinkDescUpgrade As String = ""
    Public LinkManuale As String = ""
    Public LinkInfoCloud As String = ""
    Public LinkEcommerce As String = "https://store.vendor.example/?page=product_redirect"
    Public SchermateIniziali As Integer = 3

    Public LinkPrivacy As String = "http://www.distributor.example/privacy-policy"
    Public LinkSitoDistributore As String = "http://www.distributor.example"
    Public LinkMailDistributore As String = "info@distributor.example"

    Public LinkUpdate As String = ""
    Public ControllaMail As Boolean = False
    Public LinkDownload As String = ""

    Public ColoreTestoSplash As Color = Color.White
    Public TipoIconeLinkSplash As Integer = 0
    Public SchermataInizialefc1 As Color = Color.Black
    Public SchermataInizialefc2 As Color = Color.Black
    Public SchermataInizialefc3 As Color = Color.White
    Public SchermataInizialebk1 As Color = Color.FromArgb(230, 240, 241)
    Public SchermataInizialebk2 As Color = Color.FromArgb(242, 221, 193)
    Public SchermataInizialebk3 As Color = Color.FromArgb(108, 154, 200)
    Public MostraChiamami As Boolean = False
    Public LinkChiamami As String = ""

    Public SiglaProgramma As String = "Zenrerex"
    Public EstensionePacchetto As String = "zenrerex"
    Friend TipoNuovo As Integer = -1
    Friend NuovoUsername As String = ""
    Friend NuovaPassword As String = ""
    Friend PrimaPartenza As Boolean = False
    Friend PacchettoDaAprire As String = ""

    ''' <summary>
    ''' Evaluated once, when the module initialises; attaching a debugger later does not change this
    ''' value.
    ''' </summary>
    Public DebugMode As Boolean = Debugger.IsAttached
    Friend SuperPassword As String = "<super-password>"
    Public WhiteLabelPassword As String = ""
    Public OpzioniTotali As Boolean = True
    Public BloccaNuoviDB As Boolean = False
    Public BloccaPagamenti As Boolean = False
    Public Distributore As String = "LanveBex"
    Public DistributoreLanveBex As Boolean = True
    Public SiglaAccount As String = "Zenrerex"
    Public NomeDatabaseStandard As String = ""
    Public SuperSEME As CPocketSell.SuperSemi = CPocketSell.SuperSemi.Zenrerex

    Public FontEtichetta As New Font("Calibri", 10)
    Public FontEtichettaMobile As New Font("Calibri", 8)
    Public FontCampoMobile As New Font("Calibri", 12)
    Friend PresenzaAggiornamentiEXE As Boolean = False
    Public ColoreSfondoBenvenuto As Color = Color.White
    Public SkinControllo As String = "Visual Studio 2013 Light"
    Public SkinTabella As String = "Visual Studio 2013 Light"
    Public SkinFinestra As String = "Foggy"
    Public ScaricaTemplateOnline As Boolean = False

    Public ColoreDataBaseAttuale As Color = Color.FromArgb(20, 185, 215)

    Friend Errore As New CPocketSell.CErrore

    Public FormatoStandardStampa As String = "A4"
    Public KindStandardStampa As PaperKind = PaperKind.A4

    Public MargineControlloH As Integer = 5
    Public MargineControlloW As Integer = 5
    Public SpazioEtichettaControllo As Integer = 5
    Public AltezzaControlloStandard As Integer = 45
    Public GapControlloH As Integer = 5
    Public GapControlloW As Integer = 5

    Friend FormAttivi As New List(Of FDettaglioA)

    ''' <summary>
    ''' Stays Nothing until CaricaFrammentiLUA runs; after any call it is a dictionary, possibly
    ''' empty.
    ''' </summary>
    Friend FrammentiLUA As Dictionary(Of String, List(Of FEditorScriptLUA.DatFrammento)) = Nothing

    Friend ModelloAI_LANVEBEX As String = "Zenrerex/OpenAI"
    Friend ServiziAI_LANVEBEX As String = "SQL"
    Friend ChiaveAI_LANVEBEX As String = "<openai-api-key>"

    ''' <summary>
    ''' Logging must never fail the caller, so every exception, including a failed file write, is
    ''' swallowed and the message is silently lost.
    ''' </summary>
    Public Sub ScriviErrorLog(Messaggio As String)
        Try
            Dim Utente As String = ""
            Dim Sistema As String = ""
            ' With no current Sistema, the system and user columns are written as padded empty
            ' fields.
            If Not IsNothing(NT.Sistema) Then
                Sistema = NT.Sistema.NomeSistema
                Utente = NT.Sistema.NomeUtente
            End If
            ' Fields go through StringaConSpazi with widths 20, 10 and 20 and are separated by
            ' three spaces. The intent is that timestamp, system and user line up in columns
            ' before the free-text message.
            Dim Linea As String = NT.StringaConSpazi(Now.ToString, 20) & "   " & NT.StringaConSpazi(Sistema, 10) & "   " & NT.StringaConSpazi(Utente, 20) & "   " & Messaggio & ControlChars.NewLine
            ' The file name is appended straight to PercorsoProgramma, so that path is expected to
            ' end with a directory separator.
            File.AppendAllText(NT.PercorsoProgramma & "error.log", Linea)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the dictionary on each call, so reloading does not duplicate fragments. The
    ''' embedded resource is read first with Tipo 0, then the optional data file with Tipo 1. Within
    ''' one category list, built-in fragments therefore come before file fragments.
    ''' </summary>
    Public Sub CaricaFrammentiLUA()
        FrammentiLUA = New Dictionary(Of String, List(Of FEditorScriptLUA.DatFrammento))
        Try
            Dim xdoc As New XmlDocument
            xdoc.LoadXml(Global.Zenrerex.My.Resources.Resources.fragments_lua)
            Dim Lista As XmlNodeList = xdoc.DocumentElement.GetElementsByTagName("fragment")
            For Each nodo As XmlNode In Lista
                ' A fragment element lacking a category or description attribute makes
                ' Attributes(...) return Nothing and throws here. The outer Catch then stops all
                ' further loading, keeping only the fragments added so far.
                Dim categoria As String = nodo.Attributes("category").Value
                Dim descrizione As String = nodo.Attributes("description").Value
                Dim corpo As String = nodo.InnerText
                ' Fragments with an empty category are skipped, since they would have no list to
                ' belong to.
                If categoria <> "" Then
                    Dim nuovo As New FEditorScriptLUA.DatFrammento
                    nuovo.Categoria = categoria
                    nuovo.Descrizione = descrizione
                    nuovo.Corpo = corpo
                    nuovo.Tipo = 0
                    ' Lists are created on first use of a category. Duplicate descriptions are not
                    ' checked, so the same fragment can appear twice.
                    If Not FrammentiLUA.ContainsKey(categoria) Then
                        FrammentiLUA.Add(categoria, New List(Of FEditorScriptLUA.DatFrammento))
                    End If
                    FrammentiLUA(categoria).Add(nuovo)
                End If
            Next

            ' The user file is optional; when it is absent only the built-in fragments are loaded.
            If IO.File.Exists(NT.PercorsoProgramma & "data\fragments_lua.xml") Then
                xdoc = New XmlDocument
                xdoc.Load(NT.PercorsoProgramma & "data\fragments_lua.xml")
                Lista = xdoc.DocumentElement.GetElementsByTagName("fragment")
                For Each nodo As XmlNode In Lista
                    Dim categoria As String = nodo.Attributes("category").Value
                    Dim descrizione As String = nodo.Attributes("description").Value
                    Dim corpo As String = nodo.InnerText
                    If categoria <> "" Then
                        Dim nuovo As New FEditorScriptLUA.DatFrammento
                        nuovo.Categoria = categoria
                        nuovo.Descrizione = descrizione
                        nuovo.Corpo = corpo
                        ' Tipo 1 marks fragments that came from the data file rather than the
                        ' embedded resource.
                        nuovo.Tipo = 1
                        If Not FrammentiLUA.ContainsKey(categoria) Then
                            FrammentiLUA.Add(categoria, New List(Of FEditorScriptLUA.DatFrammento))
                        End If
                        FrammentiLUA(categoria).Add(nuovo)
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

End Module
