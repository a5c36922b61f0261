' Builds the shared lookup tables of the CDati class and offers week and date-range helpers. Every
' list and dictionary here is created empty when the object is built, and only Inizializza fills
' them. Code that reads them must therefore run after Inizializza has been called at least once.
' Inizializza clears each collection before refilling it, so calling it again rebuilds the
' contents rather than adding to them. The date helpers use a Monday-to-Sunday week, and
' RangeDataSQL takes a start and end date from RangeData and turns them into strings.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Mask
Imports Microsoft.Web.WebView2.Core
Imports MoonSharp.Interpreter
Imports Newtonsoft.Json
Imports Zenrerex.CBOXSottoTabella
Imports Zenrerex.CDati
Imports Zenrerex.CPanelloImportazioneAProventi
Imports Zenrerex.CSLS
Imports System.CodeDom.Compiler
Imports System.Data.SqlClient

Partial Friend Class CDati
    Public DASINCRONIZZARE As Boolean = False
    ''' <summary>
    ''' Holds Integer.MaxValue, with the low 31 bits all set, stored as a Double.
    ''' </summary>
    Public PermessoTotale As Double = 2147483647
    ''' <summary>
    ''' Both tables are built at construction, so they are never Nothing, but they have no columns
    ''' or rows until something fills them.
    ''' </summary>
    Public TabellaTabelle As New DataTable
    Public TabellaCampi As New DataTable

    ''' <summary>
    ''' Keys are strings and each value is an untyped Object array, so whoever reads an entry must
    ''' know the order and type of its elements.
    ''' </summary>
    Public DocumentiInSospesoDaControllare As New Dictionary(Of String, Object())

    ''' <summary>
    ''' The two category lists use the same bit values 1, 2, 4 and 8 for their first four entries,
    ''' but their names differ.
    ''' </summary>
    Public CategorieClient As New List(Of DatCategoriaBitWise) 'contine elenco lista bitwise
    Public CategorieSO As New List(Of DatCategoriaBitWise) 'contine elenco lista bitwise

    Public TipiModuli As New List(Of Object())
    ''' <summary>
    ''' Each entry is a two-element array holding a display label at index 0 and an enum value at
    ''' index 1, filled in by Inizializza.
    ''' </summary>
    Public TipiReport As New List(Of Object())
    Public TipiTabelle As New List(Of Object())
    ''' <summary>
    ''' Keyed by the icon number as a string, so a lookup for icon 5 must use "5" and not the
    ''' integer 5.
    ''' </summary>
    Public TipiIconeMenu As New Dictionary(Of String, Object())
    Public TipiMyNios As New List(Of String)
    Public ImmaginiBenvenuto As New List(Of Object())
    Public GiorniSettimana As New List(Of Object())
    Public ElencoAzioniBenvenuto As New List(Of String)
    Public TipiNotifica As New List(Of Object())

    Public TipiRipetizioni As New List(Of String)
    Public TipiTempoPromemoria As New List(Of String)
    Public TipiPosponi As New List(Of String)
    Public Costanti As New Dictionary(Of String, Object)

    ''' <summary>
    ''' Refills every lookup collection in a fixed order, clearing each one first; without the
    ''' clears, a second call would append duplicates to the lists and make TipiIconeMenu.Add throw
    ''' on keys that already exist.
    ''' </summary>
    Public Sub Inizializza()
        'inizializzo le costanti------------------------------------------ 
        CategorieClient.Clear()
        ' The variable is reset with Nothing before each entry so that fields set for one entry
        ' are not carried into the next; each entry is then added to the list.
        Dim datocategoria As New DatCategoriaBitWise
        datocategoria = Nothing
        datocategoria.NomeCategoria = NT.TR("WINDOWS")
        ' The bit values are powers of two so categories can be combined in one integer, for
        ' example WEB or MOBILE gives 2 Or 4 = 6, and a single category is tested with And.
        datocategoria.Indicebitwise = 1
        CategorieClient.Add(datocategoria)
        datocategoria = Nothing
        datocategoria.NomeCategoria = NT.TR("WEB")
        datocategoria.Indicebitwise = 2
        CategorieClient.Add(datocategoria)
        datocategoria = Nothing
        datocategoria.NomeCategoria = NT.TR("MOBILE")
        datocategoria.Indicebitwise = 4
        CategorieClient.Add(datocategoria)
        datocategoria = Nothing
        datocategoria.NomeCategoria = NT.TR("TELEPHONE")
        datocategoria.Indicebitwise = 8
        CategorieClient.Add(datocategoria)
        datocategoria = Nothing
        datocategoria.NomeCategoria = NT.TR("TABLET")
        datocategoria.Indicebitwise = 16
        CategorieClient.Add(datocategoria)
        ' Operating-system names are stored as literal text and are not passed through NT.TR the
        ' way the client categories are.
        CategorieSO.Clear()
        datocategoria = Nothing
        datocategoria.NomeCategoria = "Windows"
        datocategoria.Indicebitwise = 1
        CategorieSO.Add(datocategoria)
        datocategoria = Nothing
        datocategoria.NomeCategoria = "Web"
        datocategoria.Indicebitwise = 2
        CategorieSO.Add(datocategoria)
        datocategoria = Nothing
        datocategoria.NomeCategoria = "Android"
        datocategoria.Indicebitwise = 4
        CategorieSO.Add(datocategoria)
        datocategoria = Nothing
        datocategoria.NomeCategoria = "Ios"
        datocategoria.Indicebitwise = 8
        CategorieSO.Add(datocategoria)
        ' Only labels are stored here, so the position in the list is the only thing that tells
        ' entries apart; inserting an item in the middle shifts every later index.
        TipiRipetizioni.Clear()
        TipiRipetizioni.Add(NT.TR("NEVER"))
        TipiRipetizioni.Add(NT.TR("EVERYDAY"))
        TipiRipetizioni.Add(NT.TR("EVERYWEEK"))
        TipiRipetizioni.Add(NT.TR("EVERYMONTH"))
        TipiRipetizioni.Add(NT.TR("EVERYYEAR"))
        TipiRipetizioni.Add(NT.TR("EVERY2YEAR"))
        TipiRipetizioni.Add(NT.TR("EVERY3YEAR"))
        TipiRipetizioni.Add(NT.TR("EVERY4YEAR"))
        TipiRipetizioni.Add(NT.TR("EVERY5YEAR"))
        ' Nine snooze choices, ordered from the shortest interval to the longest.
        TipiPosponi.Clear()
        TipiPosponi.Add(NT.TR("BETWEEN5MINUTE"))
        TipiPosponi.Add(NT.TR("BETWEEN10MINUTE"))
        TipiPosponi.Add(NT.TR("BETWEEN30MINUTE"))
        TipiPosponi.Add(NT.TR("BETWEEN1HOUR"))
        TipiPosponi.Add(NT.TR("BETWEEN2HOUR"))
        TipiPosponi.Add(NT.TR("BETWEEN12HOUR"))
        TipiPosponi.Add(NT.TR("BETWEEN1DAY"))
        TipiPosponi.Add(NT.TR("BETWEEN2DAY"))
        TipiPosponi.Add(NT.TR("BETWEEN1WEEK"))
        ' Ten reminder lead times, starting with zero minutes; the order again defines each index.
        TipiTempoPromemoria.Clear()
        TipiTempoPromemoria.Add(NT.TR("BEFORE0MINUTE"))
        TipiTempoPromemoria.Add(NT.TR("BEFORE5MINUTE"))
        TipiTempoPromemoria.Add(NT.TR("BEFORE10MINUTE"))
        TipiTempoPromemoria.Add(NT.TR("BEFORE30MINUTE"))
        TipiTempoPromemoria.Add(NT.TR("BEFORE1HOUR"))
        TipiTempoPromemoria.Add(NT.TR("BEFORE2HOUR"))
        TipiTempoPromemoria.Add(NT.TR("BEFORE12HOUR"))
        TipiTempoPromemoria.Add(NT.TR("BEFORE1DAY"))
        TipiTempoPromemoria.Add(NT.TR("BEFORE2DAY"))
        TipiTempoPromemoria.Add(NT.TR("BEFORE1WEEK"))
        TipiNotifica.Clear()
        ' Each entry holds a label, a CNotifica.TipiNotifica value and a flag that is 1 only for
        ' the open-card entry and 0 for the other three.
        TipiNotifica.Add({NT.TR("NOTHINGB"), CNotifica.TipiNotifica.Nessuna, 0})
        TipiNotifica.Add({NT.TR("NOTICE"), CNotifica.TipiNotifica.Avviso, 0})
        TipiNotifica.Add({NT.TR("MAIL"), CNotifica.TipiNotifica.Mail, 0})
        TipiNotifica.Add({NT.TR("OPENCARD"), CNotifica.TipiNotifica.ApriScheda, 1})
        ' Starts at Sunday so that the list index matches the numeric DayOfWeek value: index 0 is
        ' Sunday and index 6 is Saturday.
        GiorniSettimana.Clear()
        GiorniSettimana.Add({NT.TR("SUNDAY"), DayOfWeek.Sunday})
        GiorniSettimana.Add({NT.TR("MONDAY"), DayOfWeek.Monday})
        GiorniSettimana.Add({NT.TR("TUESDAY"), DayOfWeek.Tuesday})
        GiorniSettimana.Add({NT.TR("WEDNESDAY"), DayOfWeek.Wednesday})
        GiorniSettimana.Add({NT.TR("THURSDAY"), DayOfWeek.Thursday})
        GiorniSettimana.Add({NT.TR("FRIDAY"), DayOfWeek.Friday})
        GiorniSettimana.Add({NT.TR("SATURDAY"), DayOfWeek.Saturday})
        TipiReport.Clear()
        ' Nine report kinds pair a label with a CDati.TipoReport value, with Nessuno first as the
        ' empty choice.
        TipiReport.Add({NT.TR("NOTHINGA"), CDati.TipoReport.Nessuno})
        TipiReport.Add({NT.TR("REPORT1"), CDati.TipoReport.SommaValori_STAB})
        TipiReport.Add({NT.TR("REPORT2"), CDati.TipoReport.ValoriSottoTabella_STAB})
        TipiReport.Add({NT.TR("REPORT3"), CDati.TipoReport.SommaValori})
        TipiReport.Add({NT.TR("REPORT4"), CDati.TipoReport.ValoriSottoTabella})
        TipiReport.Add({NT.TR("REPORT5"), CDati.TipoReport.ValoriTabella_STAB})
        TipiReport.Add({NT.TR("REPORT6"), CDati.TipoReport.ValoriTabella})
        TipiReport.Add({NT.TR("SCRIPT"), CDati.TipoReport.Script})
        TipiReport.Add({NT.TR("REPORTAI"), CDati.TipoReport.ReportAI})
        TipiTabelle.Clear()
        ' Table kinds reuse the CDati.TipoModulo enum and start with the Nessuno entry.
        TipiTabelle.Add({NT.TR("NOTHINGA"), CDati.TipoModulo.Nessuno})
        TipiTabelle.Add({NT.TR("REGISTER"), CDati.TipoModulo.Anagrafica})
        TipiTabelle.Add({NT.TR("DOCUMENT"), CDati.TipoModulo.Documento})
        TipiTabelle.Add({NT.TR("AGENDA"), CDati.TipoModulo.Agenda})
        ImmaginiBenvenuto.Clear()
        ' Pairs a label with a background image; the first entry uses the empty 24-pixel image as
        ' its no-image choice.
        ImmaginiBenvenuto.Add({NT.TR("NOTHINGB"), My.Resources.Resources.vuoto24})
        ImmaginiBenvenuto.Add({NT.TR("BASE"), My.Resources.Resources.sfondobenvenuto1})
        ImmaginiBenvenuto.Add({NT.TR("CLOTHING"), My.Resources.Resources.sfondobenvenuto2})
        ImmaginiBenvenuto.Add({NT.TR("WORKINSTRU"), My.Resources.Resources.sfondobenvenuto3})
        ' These last four labels are literal text rather than values returned by NT.TR.
        ImmaginiBenvenuto.Add({"Produzione", My.Resources.Resources.sfondobenvenuto4})
        ImmaginiBenvenuto.Add({"Crm", My.Resources.Resources.sfondobenvenuto5})
        ImmaginiBenvenuto.Add({"Agente di commercio", My.Resources.Resources.sfondobenvenuto6})
        ImmaginiBenvenuto.Add({"Interventi tecnici", My.Resources.Resources.sfondobenvenuto7})
        ElencoAzioniBenvenuto.Clear()
        ' Entries are appended in this order, so each action is identified by its position from 0
        ' to 9.
        ElencoAzioniBenvenuto.Add(NT.TR("NOTHINGB"))
        ElencoAzioniBenvenuto.Add(NT.TR("OPENOPTION"))
        ElencoAzioniBenvenuto.Add(NT.TR("NEWCARD"))
        ElencoAzioniBenvenuto.Add(NT.TR("OPENLINK"))
        ElencoAzioniBenvenuto.Add(NT.TR("OPENLINK"))
        ElencoAzioniBenvenuto.Add(NT.TR("ADDTEMPLATE"))
        ElencoAzioniBenvenuto.Add(NT.TR("OPENYOUTDATA"))
        ElencoAzioniBenvenuto.Add(NT.TR("GOTOUPCLOUD"))
        ElencoAzioniBenvenuto.Add(NT.TR("OPENSECTION"))
        ElencoAzioniBenvenuto.Add(NT.TR("INFOSPTAB"))

        TipiMyNios.Clear()
        ' Ten categories, identified only by their list position.
        TipiMyNios.Add(NT.TR("NOTHINGCAT"))
        TipiMyNios.Add(NT.TR("PACKAGE"))
        TipiMyNios.Add(NT.TR("REPORT"))
        TipiMyNios.Add(NT.TR("TOOL"))
        TipiMyNios.Add(NT.TR("LOCALKEY"))
        TipiMyNios.Add(NT.TR("GLOBALKEY"))
        TipiMyNios.Add(NT.TR("USERKEY"))
        TipiMyNios.Add(NT.TR("PRINTER"))
        TipiMyNios.Add(NT.TR("LICENSE"))
        TipiMyNios.Add(NT.TR("LICENSECLOUD"))
        ' Each value array holds a label, two 24-pixel images and two 50-pixel images, in the B,
        ' N, G, B resource-suffix order seen in the names.
        TipiIconeMenu.Clear()
        ' Key "0" is the no-icon entry and uses empty images at both sizes.
        TipiIconeMenu.Add("0", {NT.TR("NOTHINGB"), My.Resources.Resources.vuoto24, My.Resources.Resources.vuoto24, My.Resources.Resources.vuoto50, My.Resources.Resources.vuoto50})
        TipiIconeMenu.Add("1", {NT.TR("NOMINATIVE"), My.Resources.Resources.A24B, My.Resources.Resources.A24N, My.Resources.Resources.A50G, My.Resources.Resources.A50B})
        TipiIconeMenu.Add("2", {NT.TR("CUSTOMER"), My.Resources.Resources.B24B, My.Resources.Resources.B24N, My.Resources.Resources.B50G, My.Resources.Resources.B50B})
        TipiIconeMenu.Add("3", {NT.TR("SUPPLIER"), My.Resources.Resources.C24B, My.Resources.Resources.C24N, My.Resources.Resources.C50G, My.Resources.Resources.C50B})
        TipiIconeMenu.Add("4", {NT.TR("VECTOR"), My.Resources.Resources.D24B, My.Resources.Resources.D24N, My.Resources.Resources.D50G, My.Resources.Resources.D50B})
        TipiIconeMenu.Add("5", {NT.TR("DOCUMENT"), My.Resources.Resources.E24B, My.Resources.Resources.E24N, My.Resources.Resources.E50G, My.Resources.Resources.E50B})
        TipiIconeMenu.Add("6", {NT.TR("QUOTE"), My.Resources.Resources.H24B, My.Resources.Resources.H24N, My.Resources.Resources.H50G, My.Resources.Resources.H50B})
        TipiIconeMenu.Add("7", {NT.TR("ORDER"), My.Resources.Resources.G24B, My.Resources.Resources.G24N, My.Resources.Resources.G50G, My.Resources.Resources.G50B})
        TipiIconeMenu.Add("8", {NT.TR("DDT"), My.Resources.Resources.F24B, My.Resources.Resources.F24N, My.Resources.Resources.F50G, My.Resources.Resources.F50B})
        TipiIconeMenu.Add("9", {NT.TR("CONTRACT"), My.Resources.Resources.I24B, My.Resources.Resources.I24N, My.Resources.Resources.I50G, My.Resources.Resources.I50B})
        TipiIconeMenu.Add("10", {NT.TR("INVOICE"), My.Resources.Resources.L24B, My.Resources.Resources.L24N, My.Resources.Resources.L50G, My.Resources.Resources.L50B})
        TipiIconeMenu.Add("11", {NT.TR("PEN"), My.Resources.Resources.M24B, My.Resources.Resources.M24N, My.Resources.Resources.M50G, My.Resources.Resources.M50B})
        TipiIconeMenu.Add("12", {NT.TR("BOOK"), My.Resources.Resources.N24B, My.Resources.Resources.N24N, My.Resources.Resources.N50G, My.Resources.Resources.N50B})
        TipiIconeMenu.Add("13", {NT.TR("PHONEBOOK"), My.Resources.Resources.O24B, My.Resources.Resources.O24N, My.Resources.Resources.O50G, My.Resources.Resources.O50B})
        TipiIconeMenu.Add("14", {NT.TR("CALENDAR"), My.Resources.Resources.P24B, My.Resources.Resources.P24N, My.Resources.Resources.P50G, My.Resources.Resources.P50B})
        TipiIconeMenu.Add("15", {NT.TR("WORLD"), My.Resources.Resources.Q24B, My.Resources.Resources.Q24N, My.Resources.Resources.Q50G, My.Resources.Resources.Q50B})
        TipiIconeMenu.Add("16", {NT.TR("CALCULATOR"), My.Resources.Resources.R24B, My.Resources.Resources.R24N, My.Resources.Resources.R50G, My.Resources.Resources.R50B})
        TipiIconeMenu.Add("17", {NT.TR("BANK"), My.Resources.Resources.S24B, My.Resources.Resources.S24N, My.Resources.Resources.S50G, My.Resources.Resources.S50B})
        TipiIconeMenu.Add("18", {NT.TR("MONEY"), My.Resources.Resources.T24B, My.Resources.Resources.T24N, My.Resources.Resources.T50G, My.Resources.Resources.T50B})
        TipiIconeMenu.Add("19", {NT.TR("PIGGYBANK"), My.Resources.Resources.U24B, My.Resources.Resources.U24N, My.Resources.Resources.U50G, My.Resources.Resources.U50B})
        TipiIconeMenu.Add("20", {NT.TR("PAPERCLIP"), My.Resources.Resources.V24B, My.Resources.Resources.V24N, My.Resources.Resources.V50G, My.Resources.Resources.V50B})
        TipiIconeMenu.Add("21", {NT.TR("SMARTPHONE"), My.Resources.Resources.Z24B, My.Resources.Resources.Z24N, My.Resources.Resources.Z50G, My.Resources.Resources.Z50B})
        TipiIconeMenu.Add("22", {NT.TR("CAMERA"), My.Resources.Resources.ZA24B, My.Resources.Resources.ZA24N, My.Resources.Resources.ZA50G, My.Resources.Resources.ZA50B})
        TipiIconeMenu.Add("23", {NT.TR("SCREWDRIVER"), My.Resources.Resources.ZB24B, My.Resources.Resources.ZB24N, My.Resources.Resources.ZB50G, My.Resources.Resources.ZB50B})
        TipiIconeMenu.Add("24", {NT.TR("WRENCH"), My.Resources.Resources.ZC24B, My.Resources.Resources.ZC24N, My.Resources.Resources.ZC50G, My.Resources.Resources.ZC50B})
        TipiIconeMenu.Add("25", {NT.TR("HAMMER"), My.Resources.Resources.ZD24B, My.Resources.Resources.ZD24N, My.Resources.Resources.zd50G, My.Resources.Resources.ZD50B})
        TipiIconeMenu.Add("26", {NT.TR("SQUARE"), My.Resources.Resources.ZE24B, My.Resources.Resources.ZE24N, My.Resources.Resources.ZE50G, My.Resources.Resources.ZE50B})
        TipiIconeMenu.Add("27", {NT.TR("CIRCLE"), My.Resources.Resources.ZF24B, My.Resources.Resources.ZF24N, My.Resources.Resources.ZF50G, My.Resources.Resources.ZF50B})
        TipiIconeMenu.Add("28", {NT.TR("STAR"), My.Resources.Resources.ZG24B, My.Resources.Resources.ZG24N, My.Resources.Resources.ZG50G, My.Resources.Resources.ZG50B})
        TipiIconeMenu.Add("29", {NT.TR("SPHERE"), My.Resources.Resources.ZH24B, My.Resources.Resources.ZH24N, My.Resources.Resources.ZH50G, My.Resources.Resources.ZH50B})
        TipiIconeMenu.Add("30", {NT.TR("OBJECTS"), My.Resources.Resources.ZI24B, My.Resources.Resources.ZI24N, My.Resources.Resources.ZI50G, My.Resources.Resources.ZI50B})
        TipiIconeMenu.Add("31", {NT.TR("GEAR"), My.Resources.Resources.ZL24B, My.Resources.Resources.ZL24N, My.Resources.Resources.ZL50G, My.Resources.Resources.ZL50B})
        TipiIconeMenu.Add("32", {NT.TR("CLOUD"), My.Resources.Resources.ZM24B, My.Resources.Resources.ZM24N, My.Resources.Resources.ZM50G, My.Resources.Resources.ZM50B})
        TipiIconeMenu.Add("33", {NT.TR("VIDEOCAM"), My.Resources.Resources.ZN24B, My.Resources.Resources.ZN24N, My.Resources.Resources.ZN50G, My.Resources.Resources.ZN50B})
        TipiIconeMenu.Add("34", {NT.TR("SMILE"), My.Resources.Resources.ZO24B, My.Resources.Resources.ZO24N, My.Resources.Resources.ZO50G, My.Resources.Resources.ZO50B})
    End Sub


    ''' <summary>
    ''' All four dictionaries use the default string comparer, so their keys are case-sensitive.
    ''' </summary>
    Public ElencoTabelleDB As New Dictionary(Of String, CTabellaDB)
    Public SottoTabelle As New Dictionary(Of String, CBOXSottoTabella)
    Public BoxData As New Dictionary(Of String, CBoxData)
    Public BoxAlbero As New Dictionary(Of String, CBoxAlbero)

    ''' <summary>
    ''' Returns the Monday of the Monday-to-Sunday week that contains Data; AddDays keeps the time
    ''' of day.
    ''' </summary>
    Public Function TrovaLunedi(ByVal Data As Date) As Date
        Dim lunedi As Date
        ' Sunday has DayOfWeek 0 and is treated as the last day of the week, so it goes back six
        ' days to the preceding Monday.
        If Data.DayOfWeek = DayOfWeek.Sunday Then
            lunedi = Data.AddDays(-6)
        Else
            ' Subtracts DayOfWeek minus 1 days; for example a Wednesday (3) moves back 2 days, and
            ' a Monday (1) moves 0 days and is returned unchanged.
            lunedi = Data.AddDays(0 - Data.DayOfWeek + 1)
        End If
        Return lunedi
    End Function

    ''' <summary>
    ''' Returns the Sunday that closes the Monday-to-Sunday week containing Data, keeping the time
    ''' of day.
    ''' </summary>
    Public Function TrovaDomenica(ByVal Data As Date) As Date
        Dim domenica As Date
        If Data.DayOfWeek = DayOfWeek.Sunday Then
            ' Sunday's DayOfWeek value is 0, so this adds nothing and returns Data itself.
            domenica = Data.AddDays(Data.DayOfWeek)
        Else
            ' Adds 7 minus DayOfWeek days; for example a Wednesday (3) moves forward 4 days and a
            ' Monday (1) moves forward 6 days.
            domenica = Data.AddDays(7 - Data.DayOfWeek)
        End If
        Return domenica
    End Function

    ''' <summary>
    ''' Returns the period's start and end as two strings, in that order, ready to be used in SQL
    ''' text.
    ''' </summary>
    Public Function RangeDataSQL(ByVal Data As Date, ByVal Periodo As TipoPeriodo) As List(Of String)
        ' Only elements 0 and 1 of the result are read; a list with fewer than two dates makes the
        ' indexing below throw ArgumentOutOfRangeException.
        Dim intervallo As List(Of Date) = RangeData(Data, Periodo)
        ' Each end of the range is converted separately by NT.NDATA, so both strings share
        ' whatever format that function produces.
        Dim datainizio As String = NT.NDATA(intervallo(0))
        Dim datafine As String = NT.NDATA(intervallo(1))
        Return New List(Of String) From {datainizio, datafine}
    End Function

End Class
