' Converts between comma-separated category names and numeric bitwise masks, and between display
' labels and numeric codes held in lookup collections of the class. It also reads users,
' allocators and lists from database tables through Sistema.Tabella, parsing their JSON columns
' with Newtonsoft.Json, and builds grid columns from field metadata and saved layouts.
' CaricaCategorieUtenti fills Sistema.CategorieUtenti, which GeneraBitWiseCategorieUtenti and
' GeneraStringaCategorieUtenti read, so it must run before them. Methods taking a ByRef CErrore
' reset it first; on an exception they set a code and message and return whatever they had
' gathered, Nothing or False.
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraBars
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraReports.Parameters
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraGrid.Menu
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils
Imports System.Data.SqlClient
Imports DevExpress.XtraSpreadsheet.Model
Imports DevExpress.Office.History
Imports DevExpress.XtraTreeList
Imports System.Data.SqlTypes
Imports System.Linq
Imports BcRyptHash = BCrypt.Net.BCrypt
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors
Imports DevExpress.XtraScheduler
Imports Ionic.Zip

Partial Friend Class CDati


    ' CODICE GENERALE


    'Permesso=8
    Public Function ElencoUTA(NomeTabella As String, Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As List(Of Object())
        Dim Risposta As New List(Of Object())
        errore.Reset()
        Try
            ' ListaCategorie is the mask a user must share to be listed: the table's
            ' Scaricabile_SEL when a table name is given, otherwise MMain.DB.PermessoTotale.
            Dim ListaCategorie As Double = 0
            Dim TabellaOriginale As CTabellaDB
            If NomeTabella <> "" Then
                TabellaOriginale = MMain.DB.CreaCTabellaDB(Sistema, NomeTabella)
                ' A missing table or a zero mask returns an empty list, because no user could
                ' match it.
                If IsNothing(TabellaOriginale) Then
                    Return Risposta
                Else
                    If TabellaOriginale.Scaricabile_SEL = 0 Then Return Risposta
                    ListaCategorie = TabellaOriginale.Scaricabile_SEL
                End If
            Else
                ListaCategorie = MMain.DB.PermessoTotale
            End If
            Dim Record As DataRow
            Dim NomeOtenuto As String = ""
            Dim elencoreg As New List(Of String)
            Dim elencocategorie As DataTable = Sistema.Tabella("SELECT categories,username,id,[param] FROM so_localusers WHERE eli=0")
            For Each Record In elencocategorie.Rows
                ' With numeric operands And is bitwise, and any nonzero result counts as True: a
                ' user with categories 6 (bits 2 and 4) matches mask 4 (6 And 4 = 4) but not mask
                ' 8 (6 And 8 = 0).
                If Record("categories") And ListaCategorie Then
                    NomeOtenuto = ""
                    Dim json_param As JObject = Nothing
                    ' Malformed param JSON is swallowed, so the user is still listed under the
                    ' username.
                    Try
                        json_param = JsonConvert.DeserializeObject(Of JObject)(Record("param"))
                    Catch ex As Exception
                    End Try
                    If Not IsNothing(json_param) Then
                        ' The name is chosen in this order: display_name, then initials, then
                        ' username.
                        If json_param.TryGetValue("display_name", Nothing) Then NomeOtenuto = json_param("display_name")
                        If NomeOtenuto = "" Then If json_param.TryGetValue("initials", Nothing) Then NomeOtenuto = json_param("initials")
                    End If
                    If NomeOtenuto = "" Then NomeOtenuto = Record("username")
                    ' Entries are unique by displayed name: the first user with a given name is
                    ' kept and later users with the same name are dropped, even if their id
                    ' differs. Each entry is {name, id as text, username}.
                    If elencoreg.Contains(NomeOtenuto) = False Then
                        elencoreg.Add(NomeOtenuto)
                        Risposta.Add({NomeOtenuto, Record("id").ToString, Record("username")})
                    End If
                End If
            Next
            elencoreg = Nothing
        Catch ex As Exception
            '@codice "E022" @errore LEGACY_Caricamento delle utente per la tabella
            errore.CodiceErrore = "E022"
            errore.MessaggioErrore = ex.Message
        End Try
        Return Risposta
    End Function
    'Permesso=2
    Public Function RecuperaRipartitore(Sistema As CSistema, NomeRipartitore As String, ByRef errore As CPocketSell.CErrore) As Newtonsoft.Json.Linq.JArray
        errore.Reset()
        Try
            ' Only the first matching row with eli=0 is used; if there is none, an empty JArray is
            ' returned.
            Dim tabella As DataTable = Sistema.Tabella("SELECT allocatorvalue FROM so_allocators WHERE allocatorname='" & MMain.NT.CONVAP(NomeRipartitore) & "' AND eli=0")
            Dim mode As New JArray
            If tabella.Rows.Count > 0 Then mode = JsonConvert.DeserializeObject(Of JArray)(tabella.Rows(0)("allocatorvalue"))
            tabella.Dispose()
            tabella = Nothing
            Return mode
        Catch ex As Exception
            '@codice "E254" @errore LEGACY_Errore nel recupero del ripartitore %1
            errore.CodiceErrore = "E254"
            errore.MessaggioErrore = ex.Message
            ' On failure this returns Nothing rather than an empty array, so callers can tell an
            ' error apart from an allocator with no value.
            Return Nothing
        End Try
    End Function
    Public Function RecuperaElenco(GGUIDElenco As String, Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As List(Of Dictionary(Of String, Object))
        Dim Risposta As New List(Of Dictionary(Of String, Object))
        errore.Reset()
        Try
            Dim tabella As DataTable
            tabella = Sistema.Tabella("SELECT listvalue FROM so_lists WHERE gguid='" & MMain.NT.CONVAP(GGUIDElenco) & "'")
            ' Every row with this gguid contributes, and their entries are appended in row order.
            For Each record As DataRow In tabella.Rows
                Dim elencoUs As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(record("listvalue"))
                If Not IsNothing(elencoUs) Then
                    ' Each list item must be a JSON object with v and c. A missing key or a
                    ' non-object item throws, which is caught, and the entries collected so far
                    ' are returned.
                    For Each RecPos As JObject In elencoUs
                        Dim NuovoOggetto As New Dictionary(Of String, Object)
                        'c=Conta, v=Valore
                        NuovoOggetto.Add("v", RecPos("v").ToString)
                        NuovoOggetto.Add("c", RecPos("c").ToObject(Of Integer))
                        Risposta.Add(NuovoOggetto)
                    Next
                End If
            Next
        Catch ex As Exception
            '@codice "E023" @errore LEGACY_Caricamento degli elementi dell'elenco
            errore.CodiceErrore = "E023"
            errore.MessaggioErrore = ex.Message
        End Try
        Return Risposta
    End Function
    'permesso 3
    Public Function GeneraBitWiseCategorieUtenti(Sistema As CSistema, Categorie As String) As Double
        If Categorie = "" Then Return 0
        Dim Risposta As Double = 0
        ' Sums Indicebitwise for every trimmed name found in Sistema.CategorieUtenti. "A, B" with
        ' A=1 and B=4 gives 5. Unknown names add nothing, and a repeated name is added again, so
        ' "A,A" with A=1 gives 2.
        Dim elencocateg As String() = Split(Categorie, ",")
        For N As Integer = 0 To UBound(elencocateg)
            For Each cat As DatCategoriaBitWise In Sistema.CategorieUtenti
                If cat.NomeCategoria = Trim(elencocateg(N)) Then Risposta += cat.Indicebitwise
            Next
        Next
        Return Risposta
    End Function
    'Permesso=20
    Public Function ElencoAzioniBenvenutoTONumero(Valore As String) As Integer
        ' Returns the position of the first exact match in ElencoAzioniBenvenuto. An unknown value
        ' also returns 0, the same as the first entry.
        Dim N As Integer = 0
        For Each Elemento As String In ElencoAzioniBenvenuto
            If Valore = Elemento Then Return N
            N += 1
        Next
        Return 0
    End Function
    'Permesso=10
    Public Function ImmaginiBenvenutoTONumero(Valore As String) As Integer
        ' Entries hold the label at index 0, and the result is the entry's position in the list.
        For N As Integer = 0 To ImmaginiBenvenuto.Count - 1
            If ImmaginiBenvenuto(N)(0) = Valore Then Return N
        Next
        Return 0
    End Function
    Public Function TipiTabelleTONumero(Valore As String) As Integer
        For N As Integer = 0 To TipiTabelle.Count - 1
            ' Returns the number stored at index 1 of the matching entry, not its position; an
            ' unknown label gives 0.
            If TipiTabelle(N)(0) = Valore Then Return TipiTabelle(N)(1)
        Next
        Return 0
    End Function
    Public Function TipiIconeTONumero(Valore As String) As Integer
        ' Returns the dictionary key whose entry has this label at index 0, converted implicitly
        ' to Integer; the first match in key enumeration order wins.
        For Each Chiave As String In TipiIconeMenu.Keys
            If TipiIconeMenu(Chiave)(0) = Valore Then
                Return Chiave
            End If
        Next
        Return 0
    End Function
    Public Function GiornoSettimanaToNumero(Valore As String) As Integer
        ' Same shape as the other label lookups: index 0 is the label and index 1 is the returned
        ' code.
        For Each Elemento As Object() In GiorniSettimana
            If Elemento(0) = Valore Then Return Elemento(1)
        Next
        Return 0
    End Function
    Public Function TipiReportTONumero(Valore As String) As Integer
        For Each Elemento As Object() In TipiReport
            If Elemento(0) = Valore Then Return Elemento(1)
        Next
        Return 0
    End Function
    Public Function TipiRipetizioniTONumero(Valore As String) As Integer
        ' Returns the position in TipiRipetizioni, with 0 for an unknown value.
        For N As Integer = 0 To TipiRipetizioni.Count - 1
            If TipiRipetizioni(N) = Valore Then Return N
        Next
        Return 0
    End Function
    Public Function TipiTempoPromemoriaTONumero(Valore As String) As Integer
        Dim Cont As Integer = 0
        ' Position in TipiTempoPromemoria; an unknown value maps to the first entry's 0.
        For Each Elemento As String In TipiTempoPromemoria
            If Elemento = Valore Then Return Cont
            Cont += 1
        Next
        Return 0
    End Function
    Public Function TipiNotificaTONumero(Valore As String) As Integer
        For Each Elemento As Object() In TipiNotifica
            If Elemento(0) = Valore Then Return Elemento(1)
        Next
        Return 0
    End Function
    Public Sub FiltraTipiModuli(SuperUtente As Boolean)
        ' TipiModuli is cleared before refilling, so repeated calls do not duplicate entries. The
        ' insertion order below decides which entry wins when two labels or codes coincide in the
        ' lookups that follow.
        TipiModuli.Clear()
        TipiModuli.Add({MMain.NT.TR("NOTHINGA"), TipoModulo.Nessuno})
        TipiModuli.Add({MMain.NT.TR("DASHBOARD"), TipoModulo.DashBoard})
        TipiModuli.Add({MMain.NT.TR("REGISTER"), TipoModulo.Anagrafica})
        TipiModuli.Add({MMain.NT.TR("AGENDA"), TipoModulo.Agenda})
        TipiModuli.Add({MMain.NT.TR("DOCUMENT"), TipoModulo.Documento})
        TipiModuli.Add({MMain.NT.TR("MAP"), TipoModulo.Mappa})
        TipiModuli.Add({MMain.NT.TR("GALLERY"), TipoModulo.Galleria})
        TipiModuli.Add({MMain.NT.TR(""), TipoModulo.CatalogoPDF})
        TipiModuli.Add({MMain.NT.TR("TABLE"), TipoModulo.Tabella})
        TipiModuli.Add({MMain.NT.TR("VIEW"), TipoModulo.Vista})
        TipiModuli.Add({MMain.NT.TR("WEBVIEW"), TipoModulo.WebView})
    End Sub
    Public Function NumeroToTipiModuli(Numero As Integer) As String
        ' Reads TipiModuli, so FiltraTipiModuli must have run; an unknown code returns "".
        For Each Elemento As Object() In TipiModuli
            If Elemento(1) = Numero Then Return Elemento(0)
        Next
        Return ""
    End Function
    Public Function TipiModuliTONumero(Valore As String) As Integer
        ' The first entry with this label wins; an unknown label returns 0.
        For Each Elemento As Object() In TipiModuli
            If Elemento(0) = Valore Then Return Elemento(1)
        Next
        Return 0
    End Function
    'SERVE PER REGISTRAZIONE
    Public Function GeneraBitWiseCategorieClientSO(Categorie As String) As Double
        If Categorie = "" Then Return 0
        Dim Risposta As Double = 0
        ' Same summing as for user categories, but over CategorieSO.
        Dim elencocateg As String() = Split(Categorie, ",")
        For N As Integer = 0 To UBound(elencocateg)
            For Each cat As DatCategoriaBitWise In CategorieSO
                If cat.NomeCategoria = Trim(elencocateg(N)) Then Risposta += cat.Indicebitwise
            Next
        Next
        Return Risposta
    End Function
    Public Function GeneraBitWiseCategorieClient(Categorie As String) As Double
        If Categorie = "" Then Return 0
        Dim Risposta As Double = 0
        ' Same summing over CategorieClient; unknown names contribute nothing.
        Dim elencocateg As String() = Split(Categorie, ",")
        For N As Integer = 0 To UBound(elencocateg)
            For Each cat As DatCategoriaBitWise In CategorieClient
                If cat.NomeCategoria = Trim(elencocateg(N)) Then Risposta += cat.Indicebitwise
            Next
        Next
        Return Risposta
    End Function
    Public Function GeneraStringaCategorieClientSO(Valore As Double) As String
        Dim Risposta As String = ""
        For Each cat As DatCategoriaBitWise In CategorieSO
            ' Inverse of the summing: lists each named category whose bit is set. Valore and the
            ' index are converted to Long for the bitwise And. Valore=5 with A=1, B=2, C=4 gives
            ' "A,C"; a category with index 0 never matches.
            If cat.NomeCategoria <> "" Then If CLng(Valore) And CLng(cat.Indicebitwise) Then Risposta = Risposta & cat.NomeCategoria & ","
        Next
        ' Drops the trailing comma; when nothing matched, the result stays "".
        If Len(Risposta) > 0 Then Risposta = Mid(Risposta, 1, Len(Risposta) - 1)
        Return Risposta
    End Function
    Public Function GeneraStringaCategorieClient(Valore As Double) As String
        Dim Risposta As String = ""
        For Each cat As DatCategoriaBitWise In CategorieClient
            ' Same decoding over CategorieClient, in that collection's order.
            If cat.NomeCategoria <> "" Then If CLng(Valore) And CLng(cat.Indicebitwise) Then Risposta = Risposta & cat.NomeCategoria & ","
        Next
        If Len(Risposta) > 0 Then Risposta = Mid(Risposta, 1, Len(Risposta) - 1)
        Return Risposta
    End Function
    Public Function GeneraStringaCategorieUtenti(Sistema As CSistema, Valore As Double) As String
        Dim Risposta As String = ""
        Dim CategorieAggiunte As New List(Of String)
        For Each cat As DatCategoriaBitWise In Sistema.CategorieUtenti
            ' Only when Valore is 0 are categories whose index is 0 listed, because a bitwise test
            ' against 0 can never select them.
            If Valore = 0 And cat.Indicebitwise = 0 And CategorieAggiunte.Contains(cat.NomeCategoria) = False Then
                Risposta = Risposta & cat.NomeCategoria & ","
                CategorieAggiunte.Add(cat.NomeCategoria)
            End If
            If cat.NomeCategoria <> "" Then
                ' The Boolean operand becomes -1 (True) or 0 (False) in the And. Against -1 the
                ' bitwise result is unchanged and against 0 it becomes zero, so a category is
                ' added only when it shares a bit with Valore and its name is not already listed.
                If (CLng(Valore) And CLng(cat.Indicebitwise) And (CategorieAggiunte.Contains(cat.NomeCategoria) = False)) Then
                    Risposta = Risposta & cat.NomeCategoria & ","
                    CategorieAggiunte.Add(cat.NomeCategoria)
                End If
            End If
        Next
        ' A mask of exactly 1 that matched no category is shown as "(admin)". Otherwise the
        ' trailing comma is trimmed.
        If Valore = 1 And Risposta = "" Then
            Risposta = "(admin)"
        ElseIf Len(Risposta) > 0 Then
            Risposta = Mid(Risposta, 1, Len(Risposta) - 1)
        End If
        Return Risposta
    End Function
    'PERMESSO 1
    Public Function CaricaCategorieUtenti(Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        ' The list is replaced before the query runs, so after a failure Sistema.CategorieUtenti
        ' is empty rather than stale.
        Sistema.CategorieUtenti = New List(Of DatCategoriaBitWise)
        Try
            ' Rows come sorted by bitwiseindex, and only the first row per name is kept, so a name
            ' appearing twice keeps its lowest index. Empty names are skipped.
            Dim tabella As DataTable = Sistema.Tabella("SELECT * FROM so_categories ORDER BY bitwiseindex")
            Dim usati As New List(Of String)
            For Each Record As DataRow In tabella.Rows
                If Record("categoryname") <> "" And usati.Contains(Record("categoryname")) = False Then
                    Dim NuovoElemento As DatCategoriaBitWise
                    NuovoElemento = New DatCategoriaBitWise
                    NuovoElemento.NomeCategoria = Record("categoryname")
                    NuovoElemento.Indicebitwise = Record("bitwiseindex")
                    usati.Add(Record("categoryname"))
                    Sistema.CategorieUtenti.Add(NuovoElemento)
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E024"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    'BRUTTAFUNZIONEHAHAH=54
    Public Function GeneraGrigliaDati(Sistema As CSistema, NomeTabella As String, VistaGriglia As GridView, Editabile As Boolean, ByRef errore As CPocketSell.CErrore) As Boolean
        'Diciamo che se nomne tabella è vuoto non deve uscire un errore
        errore.Reset()
        Try
            ' An empty table name returns success without touching the grid.
            If NomeTabella = "" Then Return True
            VistaGriglia.BeginInit()
            VistaGriglia.Columns.Clear()
            Dim noneditabile As Boolean = False
            Dim conf As New JArray
            ' The saved layout is the first FormeGriglie entry whose key, up to the first "|",
            ' equals the table name followed by "*". Without one, conf stays empty and fields keep
            ' the defaults from CreaCCampo.
            For Each chiave As String In MMain.NT.Sistema.FormeGriglie.Keys
                If Split(chiave, "|")(0) = NomeTabella & "*" Then
                    conf = MMain.NT.Sistema.FormeGriglie(chiave)
                    Exit For
                End If
            Next
            Dim elencocampipres As List(Of String) = Sistema.ElencoCampiEffettivi(NomeTabella)
            For Each record As DataRow In MMain.DB.TabellaCampi.Select("tablename='" & NomeTabella & "'")
                ' Deleted rows are skipped because reading their current values would throw.
                If record.RowState = DataRowState.Deleted Then Continue For
                'ELENCO CAMPI PRESENTI PER IL TIPO TABELLA
                If elencocampipres.Contains(LCase(NomeTabella & "|" & record("fieldname"))) = True _
                    And record("fieldtype") <> TipoCampo.Separatore _
                    And record("fieldtype") <> TipoCampo.Pulsante _
                    And record("fieldtype") <> TipoCampo.Html Then
                    ' In an editable grid the flag comes from the field's editable column through
                    ' NPER; in a read-only grid it is always False.
                    If Editabile = True Then
                        noneditabile = MMain.NT.NPER(record("editable"))
                    Else
                        noneditabile = False
                    End If
                    'noneditabile LA CORREGGO CON L'EDITABILE
                    Dim campoinfo As CCampo
                    campoinfo = MMain.DB.CreaCCampo(record)
                    ' The first layout entry whose NC equals the field name overrides the column
                    ' index (IN), visibility (VS) and width (WD). Sort order (SO) is applied only
                    ' when present.
                    For Each elemento As JObject In conf 'CICLO IN CONF
                        If elemento("NC").ToString = campoinfo.NomeCampo Then
                            campoinfo.IndiceColonna = elemento("IN")
                            campoinfo.VisualizzaColonna = MMain.NT.CONVBO(CInt(elemento("VS")))
                            campoinfo.LarghezzaColonna = elemento("WD")
                            If elemento.TryGetValue("SO", Nothing) = True Then
                                campoinfo.Ordinamento = CInt(elemento("SO"))
                            End If
                            Exit For
                        End If
                    Next
                    Dim Colonnanuova As DevExpress.XtraGrid.Columns.GridColumn
                    Colonnanuova = AggiungiColonnaGriglia(Sistema, VistaGriglia, Nothing, campoinfo, noneditabile, errore, False)
                    ' If a column cannot be created, the method returns False and the remaining
                    ' fields are not processed.
                    If IsNothing(Colonnanuova) Then Return False
                    ' In read-only grids, cells coloured with the disabled-field colour get the
                    ' normal column background instead.
                    If Not Editabile And (Colonnanuova.AppearanceCell.BackColor = MMain.NT.ColoreDisattivatoCampo) Then Colonnanuova.AppearanceCell.BackColor = MMain.NT.ColoreSfondoColonna
                    Dim v_all As Boolean = MMain.NT.NPER(record.Item("displayable"))
                    ' A column is shown only if both the saved layout and the field's displayable
                    ' flag allow it. A non-displayable field is also hidden from the customization
                    ' form, so the user cannot re-enable it.
                    If (campoinfo.VisualizzaColonna = False Or v_all = False) Then
                        Colonnanuova.Visible = False
                    Else
                        Colonnanuova.Visible = True
                    End If
                    If v_all = False Then Colonnanuova.OptionsColumn.ShowInCustomizationForm = False
                    VistaGriglia.Columns.Add(Colonnanuova)
                End If
            Next 'record
            VistaGriglia.EndInit()
        Catch ex As Exception
            '@codice "E025" @errore LEGACY_Errore durante la generazione della tabella (%1)
            errore.CodiceErrore = "E025"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

End Class
