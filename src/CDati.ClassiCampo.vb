' Holds the shapes CDati uses to describe fields and their on-screen controls, plus the enums that
' classify fields, modules, columns and databases. CCampoControllo pairs field metadata with an
' IControlloCampo and converts any value written to it according to its TipoCampo, which also sets
' TipoFamigliaCampo. CCampo is the plain field description, with several constructors and a Clone
' that gives the copy its own dictionaries. The other classes and structures have no logic and
' only carry values between other parts of CDati.
Imports HelperClasses.Extensions
Imports System.Xml
Partial Class CDati

  ''' <summary>
  ''' Classe per la gestione dei controlli maschera
  ''' </summary>
  ''' <remarks></remarks>
  Friend Class CCampoControllo

    ''' <summary>
    ''' Written only through the ValoreCampo setter, so what is stored here has already passed the
    ''' conversion chosen by _TipoCampo at the moment of writing.
    ''' </summary>
    Private _ValoreCampo As Object = Nothing
    ''' <summary>
    ''' Starts as Nessuno, which is outside the numeric case, so values assigned before TipoCampo is
    ''' set are kept exactly as given.
    ''' </summary>
    Private _TipoCampo As CDati.TipoCampo = CDati.TipoCampo.Nessuno

    Public GGUID As String = ""
    Public NomeCampo As String = ""
    Public NomeTabella As String = ""
    Public Controllo As IControlloCampo = Nothing
    Public ValoreCampoOLD As Object = Nothing
    ''' <summary>
    ''' Defaults to Testuale. Inside this class only the TipoCampo setter changes it, moving it to
    ''' Numerico for the seven numeric types.
    ''' </summary>
    Public TipoFamigliaCampo As CDati.TipoFamigliaCampo = CDati.TipoFamigliaCampo.Testuale
    Public Parametri As New Dictionary(Of String, Object)
    Public Stile As New Dictionary(Of String, Object)
    Public Indice As Integer = 0 'Indice del campo nella tabella
    Public Speciale As Boolean = False
    Public Criptato As Boolean = False
    Public Obbligatorio As Boolean = False
    Public Editabile As Double = 0
    Public Visualizzabile As Double = 0

    Public Pannello As String = ""
    Public IndicePannello As Integer = 0
    Public EtichettaCampo As String = ""
    Public Larghezza As CCampo.TipLarghezza = CCampo.TipLarghezza.Nessuna
    Public Altezza As Integer = 0
    Public NoDuplicabile As Boolean = False

    Public LarghezzaColonna As Integer = 0
    Public VisualizzaColonna As Boolean = False
    Public IndiceColonna As Integer = 0
    Public Ordinamento As CDati.OrdineColonna = CDati.OrdineColonna.Nessuno

    ''' <summary>
    ''' Reads return the stored object unchanged, and writes convert only for numeric types. For a
    ''' Valuta field under a culture whose decimal separator is a comma, assigning "12,5" stores the
    ''' Double 12.5. A Testo field stores the same string as it is.
    ''' </summary>
    Public Property ValoreCampo(Optional ByVal BloccoMODATT As Boolean = False) As Object
      Get
        Return Me._ValoreCampo
      End Get
      Set(ByVal value As Object)
        ' The same seven types as in the TipoCampo setter, so every field counted as Numerico is
        ' also one whose written values are converted.
        Select Case Me._TipoCampo
          Case CDati.TipoCampo.NumeroInteroBIG, CDati.TipoCampo.Percentuale, CDati.TipoCampo.Check, CDati.TipoCampo.Colore, CDati.TipoCampo.NumeroIntero, CDati.TipoCampo.NumeroVirgola, CDati.TipoCampo.Valuta
            ' Val reads only a leading number, uses "." as the decimal separator whatever the
            ' culture, and returns a Double. Text has the local decimal separator turned into "."
            ' first, so "12,5" becomes 12.5 where the comma is local, "3.7kg" becomes 3.7
            ' and "abc" becomes 0.
            If TypeOf value Is String Then value = CStr(value).Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
            value = Microsoft.VisualBasic.Val(value)
        End Select
        ' Reached for every type. For the numeric types the value has just come from Val, so what
        ' they store is always a Double, even for NumeroIntero or Check.
        Me._ValoreCampo = value
      End Set
    End Property

    ''' <summary>Valore del campo: ElencoCampi("x")(False)</summary>
    Default Public Property ValoreCampoControllo(ByVal BloccoMODATT As Boolean) As Object
      Get
        ' As the default property it lets callers read and write campo(False), and both directions
        ' forward to ValoreCampo, so the numeric conversion still applies.
        Return Me.ValoreCampo(BloccoMODATT)
      End Get
      Set(ByVal value As Object)
        Me.ValoreCampo(BloccoMODATT) = value
      End Set
    End Property

    ''' <summary>
    ''' Set TipoCampo before assigning ValoreCampo. The conversion reads the type at write time, so
    ''' a value assigned earlier is not converted afterwards.
    ''' </summary>
    Public Property TipoCampo() As CDati.TipoCampo
      Get
        Return Me._TipoCampo
      End Get
      Set(ByVal value As CDati.TipoCampo)
        Me._TipoCampo = value

        Select Case Me._TipoCampo
          Case CDati.TipoCampo.NumeroInteroBIG, CDati.TipoCampo.Percentuale, CDati.TipoCampo.Check, CDati.TipoCampo.Colore, CDati.TipoCampo.NumeroIntero, CDati.TipoCampo.NumeroVirgola, CDati.TipoCampo.Valuta
            Me.TipoFamigliaCampo = CDati.TipoFamigliaCampo.Numerico
        End Select
      End Set
    End Property


  End Class

  Friend Class CCampo
    Public Enum TipLarghezza
      Nessuna = 0
      Totale = 1
      Mezzo = 2
      Quarto = 3
      Ottavo = 4
    End Enum
    ''' <summary>
    ''' MemberwiseClone copies every field shallowly, so the copy would share Stile and Parametri
    ''' with the original. Both are replaced by new dictionaries holding the same keys and values,
    ''' so the copy can add or remove entries on its own. Espressione, Tag and Controllo still point
    ''' to the same objects as the original.
    ''' </summary>
    Public Function Clone() As CDati.CCampo
      Dim myCampoDestr As CDati.CCampo = CType(Me.MemberwiseClone(), CDati.CCampo)

      myCampoDestr.Stile = New Dictionary(Of String, Object)
      myCampoDestr.Parametri = New Dictionary(Of String, Object)

      For Each s As String In Me.Stile.Keys
        myCampoDestr.Stile.Add(s, Me.Stile(s))
      Next

      For Each s As String In Me.Parametri.Keys
        myCampoDestr.Parametri.Add(s, Me.Parametri(s))
      Next

      Return myCampoDestr
    End Function
    Public GGUID As String = ""
    Public NoDuplicabile As Boolean = False
    Public Eli As Integer = 0 'flag eliminato
    Public Arc As Integer = 0 'flag archiviato
    Public NomeCampo As String = ""
    Public NomeTabella As String = ""
    Public EtichettaCampo As String = ""
    Public EtichettaCampo2 As String = ""
    Public LarghezzaColonna As Integer = 0
    Public Larghezza As CCampo.TipLarghezza = CCampo.TipLarghezza.Nessuna
    Public Altezza As Integer = 0
    Public TipoCampo As CDati.TipoCampo = CDati.TipoCampo.Nessuno
    Public Controllo As IControlloCampo = Nothing
    Public ValoreCampo As Object = Nothing
    Public ValoreCampoOLD As Object = Nothing
    Public Editabile As Double = 0
    Public Visualizzabile As Double = 0
    Public VisualizzaColonna As Boolean
    Public Eliminabile As Double = 0

    Public Pannello As String = ""
    Public IndicePannello As Integer = 0

    Public Obbligatorio As Boolean = False
    Public Parametri As New Dictionary(Of String, Object)
    Public Espressione As New Dictionary(Of String, Object)
    Public Tag As Object = Nothing
    Public Stile As New Dictionary(Of String, Object)
    Public Indice As Integer = 0 'Indice del campo nella tabella
    Public IndiceColonna As Integer = 0 'Indice nel controllo colonna

    Public diBase As Boolean = False 'Variabile utilizzata per capire se il campo fa parte dell'insieme base dei campi di una tabelle, qando aggiorno le tabelle, se diBase è True, allora devo aggiungere il campo quando aggiorno la tabella
    Public Speciale As Boolean = False
    Public Criptato As Boolean = False
    Public Ordinamento As CDati.OrdineColonna = CDati.OrdineColonna.Nessuno

    ''' <summary>
    ''' Leaves every field at its declared default, so Stile starts empty, without the "CCS" and
    ''' "CCT" entries that most other overloads add.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Stores each colour as its ARGB Integer, background under "CCS" and text under "CCT", and
    ''' uses the same label for EtichettaCampo and EtichettaCampo2. Unlike the other overloads, it
    ''' takes the colours from the caller instead of MMain.NT.
    ''' </summary>
    Public Sub New(ByVal TipoCampo As CDati.TipoCampo, ByVal NomeCampo As String, ByVal EtichettaCampo As String, ByVal LarghezzaColonna As Integer, ByVal ColoreColonnaTesto As Color, ByVal ColoreColonnaSfondo As Color)
      Me.NomeCampo = NomeCampo
      Me.TipoCampo = TipoCampo
      Me.EtichettaCampo = EtichettaCampo
      Me.EtichettaCampo2 = EtichettaCampo
      Me.LarghezzaColonna = LarghezzaColonna
      Me.Stile.Add("CCS", ColoreColonnaSfondo.ToArgb)
      Me.Stile.Add("CCT", ColoreColonnaTesto.ToArgb)
    End Sub
    ''' <summary>
    ''' Sets only name and type and adds nothing to Stile. The zero assignments match the declared
    ''' defaults.
    ''' </summary>
    Public Sub New(ByVal TipoCampo As CDati.TipoCampo, ByVal NomeCampo As String)
      Me.NomeCampo = NomeCampo
      Me.TipoCampo = TipoCampo
      Me.EtichettaCampo = ""
      Me.EtichettaCampo2 = ""
      Me.LarghezzaColonna = 0
      Me.Visualizzabile = 0
      Me.Editabile = 0
    End Sub
    ''' <summary>
    ''' Overloads are told apart by parameter types and order. This one takes both names first and
    ''' the type last, while the four-argument String form below takes the type first, then the
    ''' table, then the field name.
    ''' </summary>
    Public Sub New(ByVal NomeCampo As String, ByVal NomeTabella As String, ByVal TipoCampo As CDati.TipoCampo)
      Me.NomeCampo = NomeCampo
      Me.NomeTabella = NomeTabella
      Me.TipoCampo = TipoCampo
      Me.Stile.Add("CCS", MMain.NT.ColoreSfondoColonna.ToArgb)
      Me.Stile.Add("CCT", MMain.NT.ColoreTestoColonna.ToArgb)
    End Sub

    Public Sub New(ByVal TipoCampo As CDati.TipoCampo, ByVal NomeTabella As String, ByVal NomeCampo As String, ByVal EtichettaCampo As String)
      Me.NomeCampo = NomeCampo
      Me.NomeTabella = NomeTabella
      Me.TipoCampo = TipoCampo
      Me.EtichettaCampo = EtichettaCampo
      Me.EtichettaCampo2 = EtichettaCampo
      Me.Stile.Add("CCS", MMain.NT.ColoreSfondoColonna.ToArgb)
      Me.Stile.Add("CCT", MMain.NT.ColoreTestoColonna.ToArgb)
    End Sub

    ''' <summary>
    ''' Both labels receive MMain.NT.TRD applied to the given text, while the other overloads store
    ''' the label as passed. NomeTabella stays empty.
    ''' </summary>
    Public Sub New(ByVal TipoCampo As CDati.TipoCampo, ByVal NomeCampo As String, ByVal EtichettaCampo As String, ByVal LarghezzaColonna As Integer)
      Me.NomeCampo = NomeCampo
      Me.TipoCampo = TipoCampo
      Me.EtichettaCampo = MMain.NT.TRD(EtichettaCampo)
      Me.EtichettaCampo2 = MMain.NT.TRD(EtichettaCampo)
      Me.LarghezzaColonna = LarghezzaColonna
      Me.Stile.Add("CCS", MMain.NT.ColoreSfondoColonna.ToArgb)
      Me.Stile.Add("CCT", MMain.NT.ColoreTestoColonna.ToArgb)
    End Sub
  End Class

  ''' <summary>
  ''' Groups the values for one movement: the Movimento choice, table and field names, a Single
  ''' quantity and a DataRow held by reference. Fields without an initialiser start as Nothing,
  ''' False or 0.
  ''' </summary>
  Friend Class DatMovDistinta

    Public Enum TipoMovimento
      Nessuno
      PrimoLivelloAlto
      TuttiLivelliAlto
      PrimoLivelloBasso
      TuttiLivelliBasso
    End Enum

    Public Movimento As CDati.DatMovDistinta.TipoMovimento = CDati.DatMovDistinta.TipoMovimento.Nessuno
    Public NomeTabellaPadre As String
    Public CampoQtaPadre As String
    Public CampoQtaControllo As String
    Public NomeTabella As String
    Public Condizione As String
    Public GGUID As String
    Public TGGUID As String
    Public ValoreQta As Single
    Public CampoQta As String
    Public Inverti As Boolean
    Public Riga As DataRow

  End Class

  ''' <summary>
  ''' A smaller carrier of the same kind, with no movement type and only the parent table and its
  ''' quantity field.
  ''' </summary>
  Friend Class DatMovimentazioni
    Public NomeTabellaPadre As String
    Public GGUID As String
    Public ValoreQta As Single
    Public CampoQtaPadre As String
    Public Condizione As String
    Public Riga As DataRow

  End Class

#Region "FORMATO STRUTTURA AI TABELLA APPOGGIO"

  ''' <summary>
  ''' As a Structure, assigning it copies NomeTabella and the dictionary references, not the
  ''' dictionaries. Parametri and Campi stay Nothing until a caller creates them.
  ''' </summary>
  Private Structure TabellaAI
    Public NomeTabella As String
    Public Parametri As Dictionary(Of String, Object)
    Public Campi As Dictionary(Of String, CampoAI)

    Public Structure CampoAI
      Public NomeCampo As String
      Public TipoCampo As CDati.TipoCampo
    End Structure
  End Structure


#End Region

#Region "FORMATO TABELLA JSON"

  ''' <summary>
  ''' A copy of this Structure shares the same JObject, so changes made through one copy are seen by
  ''' the other.
  ''' </summary>
  Private Structure DatOpMov
    Public Dati As Newtonsoft.Json.Linq.JObject
  End Structure

#End Region

  Public Structure DatCategoriaBitWise
    Public NomeCategoria As String
    Public Indicebitwise As Double
  End Structure

  Public Enum OrdineColonna
    Nessuno
    Crescente
    Decrescente
  End Enum

  Public Enum ColonnaReport
    Nessuna
    Testo
    Data
  End Enum

  Public Enum FiltroReport
    Nessuno
    Testo
    Data
  End Enum

  ''' <summary>
  ''' Utilizzato is a Single and Limite an Integer, so comparing them widens Limite to Single.
  ''' </summary>
  Public Structure DatLimite
    Public GruppoLimite As String
    Public Utilizzato As Single
    Public Limite As Integer
    Public Valido As Boolean
  End Structure

  ''' <summary>
  ''' Values are explicit, so NumeroIntero = 15 can sit beside Numero without shifting the entries
  ''' after it.
  ''' </summary>
  Public Enum GruppoCampi
    Nessuno = 0
    Testo = 1
    Numero = 2
    NumeroIntero = 15
    Separatore = 3
    ElencoStati = 4
    Data = 5
    PosizioneGeografica = 6
    SottoTabella = 7
    RipartitoreValore = 8
    ContatoreGlobale = 9
    StatoDocumento = 10
    Albero = 11
    Timer = 12
    Immagine = 13
    File = 14
    Pulsante = 16
  End Enum

  Public Enum TipoModulo
    Nessuno = 0
    DashBoard = 1
    Anagrafica = 2
    Agenda = 3
    Documento = 4
    Mappa = 5
    Galleria = 6
    Benvenuto = 7
    Tabella = 8
    ''' <summary>
    ''' Explicit values make DLL = -1 valid in the middle of the list, and the later entries do not
    ''' depend on its position.
    ''' </summary>
    DLL = -1
    Vista = 9
    CatalogoPDF = 10
    WebView = 11
    ' moduli dell'altra versione (FMain.GeneraMenu, FMain.PagineSpeciali, FTabella.Duplicazione, FPromemoria): mai creati da questa
    Report = 12
    Charts = 13
    Link = 14
    Strumento = 15
  End Enum

  Public Enum TipoCampo
    'ATTENZIONE!!!! DI FONDAMENTALE IMPORTANZA!
    'POSSO AGGIORNARE QUESTO ENUM SOLO METTENDO I VALORI IN CODA
    'IN QUANTO DI SEGUITO LO SFRUTTO IN STAMPANTE SALVANDO IL SUO INDICE
    'PER ESEMPIO HO 1 (jsonstring) NELLA SCHEDA DEL CLIENT
    'SE CAMBIO L'ORDINE DEGLI ENUM AL SUO CLIENT POTREI TROVARE UN TIPO DIFFERENTE
    Nessuno = -1
    Testo = 0
    Nota = 1
    Immagine = 2
    Percentuale = 3
    Check = 4
    Valuta = 5
    Colore = 6
    ''' <summary>
    ''' The positive values skip 7, 8, 13, 16 and 19, and Data is 18, so code must not assume the
    ''' members are consecutive.
    ''' </summary>
    Data = 18
    NumeroIntero = 9 'Interno
    NumeroVirgola = 10 'Interno
    Separatore = 11
    Elenco = 12
    Email = 14
    ContatoreGlobale = 15
    NumeroInteroBIG = 17
    SottoTabella = 20
    StatoDocumento = 21
    Albero = 22
    NONUSATO = 23 'Interno
    PosizioneGeografica = 24
    Link = 25
    Telefono = 26
    ElencoStati = 27
    File = 28
    RipartitoreValore = 29
    Firma = 30
    ElencoCheck = 31
    ElencoUtenti = 32
    Pulsante = 33
    Html = 34
    'tipi stranamente utili
    CategorieUtenti = -3
    ''' <summary>
    ''' The negative values run from -3 to -18, with -2 and -14 unused. None of them is among the
    ''' numeric cases in CCampoControllo, so values of these types are stored unconverted.
    ''' </summary>
    CategorieClient = -4
    ElencoTipiModulo = -5
    ElencoTipiReport = -13
    ElencoTabelle = -6
    ElencoCampi = -7
    ElencoCampiTotali = -10
    ElencoCampiNumero = -11
    ElencoTipiTabelle = -8
    ElencoTipiIconeMenu = -9
    ElencoGiorniSettimana = -12
    LinkImpostazioni = -15
    ElencoTipiCampi = -16
    ElencoCampiCheck = -17
    CategorieClientOS = -18
  End Enum

  Public Enum TipoDataBase
    Nessuno = 0
    Access = 1
    ''' <summary>
    ''' Has no explicit value, so it takes 2, one more than Access.
    ''' </summary>
    SQLServer
  End Enum

  ''' <summary>
  ''' CCampoControllo starts at Testuale, and its TipoCampo setter only ever assigns Numerico.
  ''' </summary>
  Public Enum TipoFamigliaCampo
    Nessuno = -1
    Testuale = 0
    Numerico = 1
  End Enum

End Class
