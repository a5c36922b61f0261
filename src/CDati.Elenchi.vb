' Builds the lookup lists the rest of CDati works from. RangeData turns a period kind into a
' start/end pair anchored at the current clock. ElencoPeriodi, ElencoFormatiData and
' ElencoTipoCampi return fixed label-to-value tables, and GruppoCampo searches a table shaped like
' ElencoTipoCampi's. The Elenco* methods that take a CSistema read system tables through
' Sistema.Tabella, keeping only rows with eli=0. ElencoTipoValute builds its currency table once
' and keeps it in ElencoValute for later calls.
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports Newtonsoft.Json
Partial Class CDati


  ''' <summary>
  ''' Returns two values, the start at 00:00:00 and the end at 23:59:59 of the chosen span. Every
  ''' case computes from Now rather than from Data. A Periodo with no matching Case returns an empty
  ''' list, so callers that index (0) and (1) must pass a handled value.
  ''' </summary>
  Public Function RangeData(ByVal Data As DateTime, ByVal Periodo As TipoPeriodo) As List(Of DateTime)
    Dim retData As New List(Of DateTime)
    Select Case Periodo
      Case TipoPeriodo.GiornoCorrente
        Dim OggiSoloData As DateTime = Now
        retData.Add(New DateTime(OggiSoloData.Year, OggiSoloData.Month, OggiSoloData.Day, 0, 0, 0))
        retData.Add(New DateTime(OggiSoloData.Year, OggiSoloData.Month, OggiSoloData.Day, 23, 59, 59))
      ' Today's midnight and today's 23:59:59 are both shifted back one day, so the pair is a full
      ' calendar day even across a month boundary.
      Case TipoPeriodo.Giornoprima
        Dim OggiSoloData As DateTime = New DateTime(Now.Year, Now.Month, Now.Day, 0, 0, 0)
        Dim domani As DateTime = New DateTime(Now.Year, Now.Month, Now.Day, 23, 59, 59)
        retData.Add(OggiSoloData.AddDays(-1))
        retData.Add(domani.AddDays(-1))
      Case TipoPeriodo.Giorno2Prima
        Dim OggiSoloData As DateTime = New DateTime(Now.Year, Now.Month, Now.Day, 0, 0, 0)
        Dim domani As DateTime = New DateTime(Now.Year, Now.Month, Now.Day, 23, 59, 59)
        retData.Add(OggiSoloData.AddDays(-2))
        retData.Add(domani.AddDays(-2))
      ' The week bounds are whatever TrovaLunedi and TrovaDomenica return for Now. Only their date
      ' parts are kept, with the times forced to 00:00:00 and 23:59:59.
      Case TipoPeriodo.SettimanaCorrente
        Dim lunedi As Date = TrovaLunedi(Now)
        Dim domenica As Date = TrovaDomenica(Now)
        Dim lunediSoloData = New DateTime(lunedi.Year, lunedi.Month, lunedi.Day, 0, 0, 0)
        Dim domenicaData = New DateTime(domenica.Year, domenica.Month, domenica.Day, 23, 59, 59)
        retData.Add(lunediSoloData)
        retData.Add(domenicaData)
      ' The past week cases move the reference date back 7 or 14 days before looking up its
      ' bounds. The future week cases instead look up the current week and then shift both bounds
      ' forward.
      Case TipoPeriodo.SettimanaPrima
        Dim sp As Date
        sp = Now.AddDays(-7)
        Dim lunedi As Date = TrovaLunedi(sp)
        Dim domenica As Date = TrovaDomenica(sp)
        Dim lunediSoloData = New DateTime(lunedi.Year, lunedi.Month, lunedi.Day, 0, 0, 0)
        Dim domenicaData = New DateTime(domenica.Year, domenica.Month, domenica.Day, 23, 59, 59)
        retData.Add(lunediSoloData)
        retData.Add(domenicaData)
      Case TipoPeriodo.Settimana2Prima
        Dim sp As Date
        sp = Now.AddDays(-14)
        Dim lunedi As Date = TrovaLunedi(sp)
        Dim domenica As Date = TrovaDomenica(sp)
        Dim lunediSoloData = New DateTime(lunedi.Year, lunedi.Month, lunedi.Day, 0, 0, 0)
        Dim domenicaData = New DateTime(domenica.Year, domenica.Month, domenica.Day, 23, 59, 59)
        retData.Add(lunediSoloData)
        retData.Add(domenicaData)
      ' The end value starts at 23:59:59 on day 1, adds one month and subtracts one day, which
      ' gives the last day of the month whatever its length. For February in a leap year, day 1 of
      ' March minus one day gives the 29th.
      Case TipoPeriodo.MeseCorrente
        Dim primoDelMeseCorrente As New DateTime(Now.Year, Now.Month, 1, 0, 0, 0)
        Dim ultimoDelMeseCorrente As New DateTime(Now.Year, Now.Month, 1, 23, 59, 59)
        retData.Add(primoDelMeseCorrente)
        retData.Add(ultimoDelMeseCorrente.AddMonths(1).AddDays(-1))
      Case TipoPeriodo.MesePrima
        ' Only Year and Month of the shifted date are used. AddMonths clamping the day, for
        ' example from the 31st to the 28th or 29th, has no effect on the result.
        Dim Mesesp As New DateTime
        Mesesp = Now
        Mesesp = Mesesp.AddMonths(-1)
        Dim primoDelMeseCorrente As New DateTime(Mesesp.Year, Mesesp.Month, 1, 0, 0, 0)
        Dim ultimoDelMeseCorrente As New DateTime(Mesesp.Year, Mesesp.Month, 1, 23, 59, 59)
        retData.Add(primoDelMeseCorrente)
        retData.Add(ultimoDelMeseCorrente.AddMonths(1).AddDays(-1))
      Case TipoPeriodo.Mese2Prima
        Dim Mesesp As New DateTime
        Mesesp = Now
        Mesesp = Mesesp.AddMonths(-2)
        Dim primoDelMeseCorrente As New DateTime(Mesesp.Year, Mesesp.Month, 1, 0, 0, 0)
        Dim ultimoDelMeseCorrente As New DateTime(Mesesp.Year, Mesesp.Month, 1, 23, 59, 59)
        retData.Add(primoDelMeseCorrente)
        retData.Add(ultimoDelMeseCorrente.AddMonths(1).AddDays(-1))

      ' Year ranges run from January 1 at 00:00:00 to December 31 at 23:59:59 of the target year.
      Case TipoPeriodo.AnnoCorrente
        Dim primoDellAnnoCorrente As New DateTime(Now.Year, 1, 1, 0, 0, 0)
        Dim ultimoDellAnnoCorrente As New DateTime(Now.Year, 12, 31, 23, 59, 59)
        retData.Add(primoDellAnnoCorrente)
        retData.Add(ultimoDellAnnoCorrente)
      Case TipoPeriodo.AnnoPrima
        Dim primoDellAnnoCorrente As New DateTime(Now.Year - 1, 1, 1, 0, 0, 0)
        Dim ultimoDellAnnoCorrente As New DateTime(Now.Year - 1, 12, 31, 23, 59, 59)
        retData.Add(primoDellAnnoCorrente)
        retData.Add(ultimoDellAnnoCorrente)
      Case TipoPeriodo.Anno2Prima
        Dim primoDellAnnoCorrente As New DateTime(Now.Year - 2, 1, 1, 0, 0, 0)
        Dim ultimoDellAnnoCorrente As New DateTime(Now.Year - 2, 12, 31, 23, 59, 59)
        retData.Add(primoDellAnnoCorrente)
        retData.Add(ultimoDellAnnoCorrente)

      ' The date is moved forward first and then truncated, so a date near the end of a month or
      ' year rolls over correctly.
      Case TipoPeriodo.GiornoDopo
        Dim dopodomani As DateTime = Now
        dopodomani = dopodomani.AddDays(1)
        retData.Add(New DateTime(dopodomani.Year, dopodomani.Month, dopodomani.Day, 0, 0, 0))
        retData.Add(New DateTime(dopodomani.Year, dopodomani.Month, dopodomani.Day, 23, 59, 59))
      Case TipoPeriodo.Giorno2Dopo
        Dim dopodomani As DateTime = Now
        dopodomani = dopodomani.AddDays(2)
        retData.Add(New DateTime(dopodomani.Year, dopodomani.Month, dopodomani.Day, 0, 0, 0))
        retData.Add(New DateTime(dopodomani.Year, dopodomani.Month, dopodomani.Day, 23, 59, 59))
      Case TipoPeriodo.SettimanaDopo
        Dim lunedi As Date = TrovaLunedi(Now)
        Dim domenica As Date = TrovaDomenica(Now)
        lunedi = lunedi.AddDays(7)
        domenica = domenica.AddDays(7)
        Dim lunediSoloData = New DateTime(lunedi.Year, lunedi.Month, lunedi.Day, 0, 0, 0)
        Dim domenicaData = New DateTime(domenica.Year, domenica.Month, domenica.Day, 23, 59, 59)
        retData.Add(lunediSoloData)
        retData.Add(domenicaData)
      Case TipoPeriodo.Settimana2Dopo
        Dim lunedi As Date = TrovaLunedi(Now)
        Dim domenica As Date = TrovaDomenica(Now)
        lunedi = lunedi.AddDays(14)
        domenica = domenica.AddDays(14)
        Dim lunediSoloData = New DateTime(lunedi.Year, lunedi.Month, lunedi.Day, 0, 0, 0)
        Dim domenicaData = New DateTime(domenica.Year, domenica.Month, domenica.Day, 23, 59, 59)
        retData.Add(lunediSoloData)
        retData.Add(domenicaData)
      Case TipoPeriodo.MeseDopo
        Dim mesedopo As DateTime = Now
        mesedopo = mesedopo.AddMonths(1)
        Dim primoDelMeseDopo As New DateTime(mesedopo.Year, mesedopo.Month, 1, 0, 0, 0)
        Dim ultimoDelMeseDopo As New DateTime(mesedopo.Year, mesedopo.Month, 1, 23, 59, 59)
        retData.Add(primoDelMeseDopo)
        retData.Add(ultimoDelMeseDopo.AddMonths(1).AddDays(-1))
      Case TipoPeriodo.Mese2Dopo
        Dim mesedopo As DateTime = Now
        mesedopo = mesedopo.AddMonths(2)
        Dim primoDelMeseDopo As New DateTime(mesedopo.Year, mesedopo.Month, 1, 0, 0, 0)
        Dim ultimoDelMeseDopo As New DateTime(mesedopo.Year, mesedopo.Month, 1, 23, 59, 59)
        retData.Add(primoDelMeseDopo)
        retData.Add(ultimoDelMeseDopo.AddMonths(1).AddDays(-1))
      Case TipoPeriodo.AnnoDopo
        Dim annodopo As DateTime = Now
        annodopo = annodopo.AddYears(1)
        Dim primoDellAnnoDopo As New DateTime(annodopo.Year, 1, 1, 0, 0, 0)
        Dim ultimoDellAnnoDopo As New DateTime(annodopo.Year, 12, 31, 23, 59, 59)
        retData.Add(primoDellAnnoDopo)
        retData.Add(ultimoDellAnnoDopo)
      Case TipoPeriodo.Anno2Dopo
        Dim annodopo As DateTime = Now
        annodopo = annodopo.AddYears(2)
        Dim primoDellAnnoDopo As New DateTime(annodopo.Year, 1, 1, 0, 0, 0)
        Dim ultimoDellAnnoDopo As New DateTime(annodopo.Year, 12, 31, 23, 59, 59)
        retData.Add(primoDellAnnoDopo)
        retData.Add(ultimoDellAnnoDopo)
      ' "All past" covers from midnight fifty years before today up to the end of today. "All
      ' future" covers from midnight today up to the end of the day fifty years ahead. Both
      ' therefore include today.
      Case TipoPeriodo.TuttoPassato
        Dim OggiSoloData As DateTime = New DateTime(Now.Year, Now.Month, Now.Day, 0, 0, 0)
        Dim domani As DateTime = New DateTime(Now.Year, Now.Month, Now.Day, 23, 59, 59)
        retData.Add(OggiSoloData.AddYears(-50))
        retData.Add(domani)
      Case TipoPeriodo.TuttoFuturo
        Dim OggiSoloData As DateTime = New DateTime(Now.Year, Now.Month, Now.Day, 0, 0, 0)
        Dim domani As DateTime = New DateTime(Now.Year, Now.Month, Now.Day, 23, 59, 59)
        retData.Add(OggiSoloData)
        retData.Add(domani.AddYears(50))
    End Select
    Return retData
  End Function
  ''' <summary>
  ''' Maps each label NT.TR returns for a fixed tag to a one-element array holding the matching
  ''' TipoPeriodo, which can then be passed to RangeData. Dictionary.Add throws if two tags yield
  ''' the same label, so the labels must stay distinct.
  ''' </summary>
  Public Function ElencoPeriodi() As Dictionary(Of String, Object())
    Dim Dati As Dictionary(Of String, Object()) = New Dictionary(Of String, Object())

    Dati.Add(NT.TR("CURRENTDAY"), {CDati.TipoPeriodo.GiornoCorrente})
    Dati.Add(NT.TR("CURRENTWEEK"), {CDati.TipoPeriodo.SettimanaCorrente})
    Dati.Add(NT.TR("CURRENTMONTH"), {CDati.TipoPeriodo.MeseCorrente})
    Dati.Add(NT.TR("CURRENTYEAR"), {CDati.TipoPeriodo.AnnoCorrente})

    Dati.Add(NT.TR("LASTDAY"), {CDati.TipoPeriodo.Giornoprima})
    Dati.Add(NT.TR("LASTWEEK"), {CDati.TipoPeriodo.SettimanaPrima})
    Dati.Add(NT.TR("LASTMONTH"), {CDati.TipoPeriodo.MesePrima})
    Dati.Add(NT.TR("LASTYEAR"), {CDati.TipoPeriodo.AnnoPrima})

    Dati.Add(NT.TR("LAST2DAY"), {CDati.TipoPeriodo.Giorno2Prima})
    Dati.Add(NT.TR("LAST2WEEK"), {CDati.TipoPeriodo.Settimana2Prima})
    Dati.Add(NT.TR("LAST2MONTH"), {CDati.TipoPeriodo.Mese2Prima})
    Dati.Add(NT.TR("LAST2YEAR"), {CDati.TipoPeriodo.Anno2Prima})

    Dati.Add(NT.TR("NEXTDAY"), {CDati.TipoPeriodo.GiornoDopo})
    Dati.Add(NT.TR("NEXTWEEK"), {CDati.TipoPeriodo.SettimanaDopo})
    Dati.Add(NT.TR("NEXTMONTH"), {CDati.TipoPeriodo.MeseDopo})
    Dati.Add(NT.TR("NEXTYEAR"), {CDati.TipoPeriodo.AnnoDopo})

    Dati.Add(NT.TR("NEXT2DAY"), {CDati.TipoPeriodo.Giorno2Dopo})
    Dati.Add(NT.TR("NEXT2WEEK"), {CDati.TipoPeriodo.Settimana2Dopo})
    Dati.Add(NT.TR("NEXT2MONTH"), {CDati.TipoPeriodo.Mese2Dopo})
    Dati.Add(NT.TR("NEXT2YEAR"), {CDati.TipoPeriodo.Anno2Dopo})

    Dati.Add(NT.TR("LASTALL"), {CDati.TipoPeriodo.TuttoPassato})
    Dati.Add(NT.TR("NEXTALL"), {CDati.TipoPeriodo.TuttoFuturo})
    Return Dati
  End Function

  ''' <summary>
  ''' Fixed internal keys are mapped to one-element arrays with their display text. Callers look up
  ''' by "data", "ora" or "dataora", not by the label.
  ''' </summary>
  Public Function ElencoFormatiData() As Dictionary(Of String, Object())
    Dim Dati As Dictionary(Of String, Object()) = New Dictionary(Of String, Object())
    Dati.Add("data", {NT.TR("DATE")})
    Dati.Add("ora", {NT.TR("HOUR")})
    Dati.Add("dataora", {NT.TR("DATEHOUR")})

    Return Dati
  End Function
  ''' <summary>
  ''' Quotes in NomeTabella are doubled before being placed inside the SQL literal. Rows are read in
  ''' printname order, and a row is kept only when NT.NPER of its displayable column is true. Each
  ''' entry is keyed by gguid, with {printname, printtype} as its value, so a repeated gguid would
  ''' make Add throw.
  ''' </summary>
  Public Function ElencoStampe(Sistema As CSistema, NomeTabella As String) As Dictionary(Of String, Object())
    Dim Dati As New Dictionary(Of String, Object())
    Dim tabstampe = Sistema.Tabella("SELECT gguid,printname,printtype,displayable FROM so_prints WHERE [tablename]='" & Replace(NomeTabella, "'", "''") & "' AND eli=0 ORDER BY printname")
    For Each Riga As DataRow In tabstampe.Rows
      If NT.NPER(Riga("displayable")) Then
        Dati.Add(Riga("gguid"), {Riga("printname"), Riga("printtype")})
      End If
    Next
    Return Dati

  End Function

  ''' <summary>
  ''' Reads only root rows (root=1) in ind order and maps each gguid to its nodename. A repeated
  ''' gguid would make Add throw.
  ''' </summary>
  Public Function ElencoAlberi(Sistema As CSistema) As Dictionary(Of String, String)
    Dim tabAlberi = Sistema.Tabella("SELECT gguid,nodename FROM so_trees WHERE root=1 AND eli=0 ORDER BY ind")

    Dim retDic As New Dictionary(Of String, String)
    For Each r As DataRow In tabAlberi.Rows
      retDic.Add(r("gguid"), r("nodename"))
    Next
    Return retDic

  End Function
  ''' <summary>
  ''' The key combines the name and the index with "|", so the same name under two indexes gives two
  ''' entries. An exact repeat is skipped. For example, a row with name A and index 2 gives key
  ''' "A|2" and value 2.
  ''' </summary>
  Public Function ElencoArchivi(Sistema As CSistema, NomeTabella As String) As Dictionary(Of String, Integer)
    Dim tabAlberi = Sistema.Tabella("SELECT archivename,arcindex FROM so_archives WHERE tablename='" & Replace(NomeTabella, "'", "''") & "' AND eli=0 ORDER BY ind")

    Dim retDic As New Dictionary(Of String, Integer)
    For Each r As DataRow In tabAlberi.Rows
      If Not retDic.ContainsKey(r("archivename") & "|" & r("arcindex")) Then
        retDic.Add(r("archivename") & "|" & r("arcindex"), r("arcindex"))
      End If

    Next
    Return retDic

  End Function

  ''' <summary>
  ''' Rows are visited in ind order. When constantkey repeats, the first value is kept and later
  ''' rows are ignored.
  ''' </summary>
  Public Function ElencoCostanti(Sistema As CSistema) As Dictionary(Of String, Object)
    Dim tabAlberi = Sistema.Tabella("SELECT * FROM so_constant WHERE eli=0 ORDER BY ind")

    Dim retDic As New Dictionary(Of String, Object)
    For Each r As DataRow In tabAlberi.Rows
      If Not retDic.ContainsKey(r("constantkey")) Then
        retDic.Add(r("constantkey"), r("constantvalue"))
      End If
    Next
    Return retDic

  End Function
  ''' <summary>
  ''' Wraps the single table name in a list and delegates to the list overload, so both overloads
  ''' return the same shape.
  ''' </summary>
  Public Function ElencoCampiFileXEsportazione(Sistema As CSistema, NomeTabella As String) As Dictionary(Of String, List(Of Object()))
    Dim elenco = New List(Of String)
    elenco.Add(NomeTabella)
    Return ElencoCampiFileXEsportazione(Sistema, elenco)

  End Function
  ''' <summary>
  ''' Groups fields by tablename, and each field becomes {fieldname, fieldtype}. Only field types 2,
  ''' 30 and 28 are selected. "*welcome*" and "*logo*" add an empty list under their own name and
  ''' run no query. "*" queries every table, and any other value queries just that table. Because
  ''' results are appended, passing "*" together with a specific name lists that table's fields
  ''' twice. Repeating "*welcome*" or "*logo*" in the input makes Add throw.
  ''' </summary>
  Public Function ElencoCampiFileXEsportazione(Sistema As CSistema, NomeTabelle As List(Of String)) As Dictionary(Of String, List(Of Object()))

    Dim retDic As New Dictionary(Of String, List(Of Object()))
    For Each NomeTabella In NomeTabelle
      ' The table is reset on each pass, so the two sentinel names reach the row loop with Nothing
      ' and skip it.
      Dim tabAlberi As DataTable = Nothing
      If NomeTabella = "*welcome*" Then
        retDic.Add("*welcome*", New List(Of Object()))
      Else
        If NomeTabella = "*logo*" Then
          retDic.Add("*logo*", New List(Of Object()))
        Else
          If NomeTabella = "*" Then
            '     se è * allora tutti gli archivi
            tabAlberi = Sistema.Tabella("SELECT * From so_fields WHERE (fieldtype=2 or fieldtype=30 or fieldtype=28)")
          Else
            tabAlberi = Sistema.Tabella("SELECT * From so_fields WHERE  tablename ='" & Replace(NomeTabella, "'", "''") & "' and (fieldtype=2 or fieldtype=30 or fieldtype=28)")
          End If
        End If
      End If
      If Not IsNothing(tabAlberi) Then
        For Each r As DataRow In tabAlberi.Rows
          ' A table's list is created the first time one of its rows appears, and later rows for
          ' the same table are added to that list.
          If Not retDic.ContainsKey(r("tablename")) Then
            retDic.Add(r("tablename"), New List(Of Object()))
          End If
          retDic(r("tablename")).Add({r("fieldname"), r("fieldtype")})
        Next
      End If
    Next
    Return retDic

  End Function
  ''' <summary>
  ''' After the first successful build, every call returns the same cached dictionary instance, so
  ''' changes a caller makes to it are seen by later callers.
  ''' </summary>
  Public Function ElencoTipoValute() As Dictionary(Of String, Object())
    If Not IsNothing(ElencoValute) Then
      Return ElencoValute

    End If
    Dim retDic As New Dictionary(Of String, Object())
    Dim retDicFull As New Dictionary(Of String, Dictionary(Of String, String))

    ' Walks every culture the runtime knows and skips the invariant one. The result maps each
    ' culture name to {native name, ISO currency code}.
    Dim cultureList As CultureInfo() = CultureInfo.GetCultures(CultureTypes.AllCultures)
    For Each Culture As CultureInfo In cultureList
      Try
        Dim Region As RegionInfo
        If Not Culture.Equals(CultureInfo.InvariantCulture) Then
          ' This constructor throws for cultures that have no region, such as neutral ones. The
          ' Catch below then drops that culture before anything is added for it.
          Region = New RegionInfo(Culture.LCID)
        End If

        If Not Culture.Equals(CultureInfo.InvariantCulture) Then
          ' Different cultures can share a name, so the check keeps the first and avoids a
          ' duplicate-key exception on Add.
          If Not retDic.ContainsKey(Culture.TextInfo.CultureName) Then

            retDic.Add(Culture.TextInfo.CultureName, {Culture.NativeName, New RegionInfo(Culture.LCID).ISOCurrencySymbol})

          End If
          If Not retDicFull.ContainsKey(Culture.NativeName) Then
            Dim ValoreDic As New Dictionary(Of String, String)
            ValoreDic.Add("CULT", Culture.TextInfo.CultureName)
            Dim VariabiliCultura As RegionInfo = New RegionInfo(Culture.LCID)
            ValoreDic.Add("CUR", VariabiliCultura.ISOCurrencySymbol)
            ValoreDic.Add("SIM", VariabiliCultura.CurrencySymbol)

            retDicFull.Add(Culture.NativeName, ValoreDic)
          End If
        End If
      Catch ex As Exception

      End Try
    Next
    ' Stored only after the whole loop, so a call that throws before this point leaves the cache
    ' empty, and the next call starts over.
    ElencoValute = retDic
    Return retDic
  End Function

  ''' <summary>
  ''' Scans ListaCampi in order and returns element 1 of the first entry whose element 0 equals
  ''' Tipo. If no entry matches, or the dictionary is empty, it returns GruppoCampi.Nessuno. It
  ''' expects arrays shaped like ElencoTipoCampi's {TipoCampo, GruppoCampi}.
  ''' </summary>
  Public Function GruppoCampo(Tipo As TipoCampo, ListaCampi As Dictionary(Of String, Object())) As CDati.GruppoCampi
    Dim Ris As CDati.GruppoCampi = CDati.GruppoCampi.Nessuno
    For Each k In ListaCampi.Keys
      If ListaCampi(k)(0) = Tipo Then
        Return ListaCampi(k)(1)
      End If
    Next
    Return Ris
  End Function

  ''' <summary>
  ''' Each label maps to {TipoCampo, GruppoCampi}. Several field types share a group, for example
  ''' Check with NumeroIntero, Firma with Immagine and ContatoreGlobale with Testo. Code that
  ''' branches on the group therefore treats those types alike.
  ''' </summary>
  Public Function ElencoTipoCampi(Optional Tutti As Boolean = False) As Dictionary(Of String, Object())
    Dim Dati As Dictionary(Of String, Object()) = New Dictionary(Of String, Object())
    Dati.Add(NT.TR("TEXT"), {CDati.TipoCampo.Testo, CDati.GruppoCampi.Testo})
    Dati.Add(NT.TR("NOTE"), {CDati.TipoCampo.Nota, CDati.GruppoCampi.Testo})
    Dati.Add(NT.TR("MAIL"), {CDati.TipoCampo.Email, CDati.GruppoCampi.Testo})
    Dati.Add(NT.TR("TELEPHONE"), {CDati.TipoCampo.Telefono, CDati.GruppoCampi.Testo})
    Dati.Add(NT.TR("LINK"), {CDati.TipoCampo.Link, CDati.GruppoCampi.Testo})
    Dati.Add(NT.TR("LIST"), {CDati.TipoCampo.Elenco, CDati.GruppoCampi.Testo})
    Dati.Add(NT.TR("LISTCHECK"), {CDati.TipoCampo.ElencoCheck, CDati.GruppoCampi.Testo})
    Dati.Add(NT.TR("LISTUSER"), {CDati.TipoCampo.ElencoUtenti, CDati.GruppoCampi.Testo})
    Dati.Add(NT.TR("HTML"), {CDati.TipoCampo.Html, CDati.GruppoCampi.Testo})
    Dati.Add(NT.TR("INTNUMBER"), {CDati.TipoCampo.NumeroIntero, CDati.GruppoCampi.NumeroIntero})
    ' NumeroInteroBIG is listed only when NT.SuperU is true or the caller passes Tutti. Otherwise
    ' GruppoCampo, searching this table, returns Nessuno for that type.
    If NT.SuperU Or Tutti Then
      Dati.Add(NT.TR("INTBNUMBER"), {CDati.TipoCampo.NumeroInteroBIG, CDati.GruppoCampi.Numero})
    End If
    Dati.Add(NT.TR("CHECK"), {CDati.TipoCampo.Check, CDati.GruppoCampi.NumeroIntero})
    Dati.Add(NT.TR("DECIMALNUMBER"), {CDati.TipoCampo.NumeroVirgola, CDati.GruppoCampi.Numero})
    Dati.Add(NT.TR("CURRENCY"), {CDati.TipoCampo.Valuta, CDati.GruppoCampi.Numero})
    Dati.Add(NT.TR("PERCENTAGE"), {CDati.TipoCampo.Percentuale, CDati.GruppoCampi.Numero})
    Dati.Add(NT.TR("COLOR"), {CDati.TipoCampo.Colore, CDati.GruppoCampi.Numero})

    ' The remaining types mostly map to a group of their own name. A missing label translation
    ' that repeats an earlier key would make Add throw here.
    Dati.Add(NT.TR("LISTSTATES"), {CDati.TipoCampo.ElencoStati, CDati.GruppoCampi.ElencoStati})
    Dati.Add(NT.TR("SEPARATOR"), {CDati.TipoCampo.Separatore, CDati.GruppoCampi.Separatore})
    Dati.Add(NT.TR("BUTTON"), {CDati.TipoCampo.Pulsante, CDati.GruppoCampi.Pulsante})
    Dati.Add(NT.TR("DATE"), {CDati.TipoCampo.Data, CDati.GruppoCampi.Data})
    Dati.Add(NT.TR("GEOGRAPHICLOCATION"), {CDati.TipoCampo.PosizioneGeografica, CDati.GruppoCampi.PosizioneGeografica})
    Dati.Add(NT.TR("SUBTABLE"), {CDati.TipoCampo.SottoTabella, CDati.GruppoCampi.SottoTabella})
    Dati.Add(NT.TR("VALUEALLOCATOR"), {CDati.TipoCampo.RipartitoreValore, CDati.GruppoCampi.RipartitoreValore})
    Dati.Add(NT.TR("GLOBALCOUNTER"), {CDati.TipoCampo.ContatoreGlobale, CDati.GruppoCampi.Testo})
    Dati.Add(NT.TR("DOCUMENTSTATE"), {CDati.TipoCampo.StatoDocumento, CDati.GruppoCampi.StatoDocumento})
    Dati.Add(NT.TR("TREE"), {CDati.TipoCampo.Albero, CDati.GruppoCampi.Albero})
    Dati.Add(NT.TR("IMAGE"), {CDati.TipoCampo.Immagine, CDati.GruppoCampi.Immagine})
    Dati.Add(NT.TR("SIGNATURE"), {CDati.TipoCampo.Firma, CDati.GruppoCampi.Immagine})
    Dati.Add(NT.TR("FILE"), {CDati.TipoCampo.File, CDati.GruppoCampi.File})

    Return Dati
  End Function

End Class
