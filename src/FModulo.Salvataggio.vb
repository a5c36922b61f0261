' Validates the module settings the user entered in the editor grids, packs them into a
' string-keyed dictionary, serializes it to JSON and stores it on the edited module row before
' closing the form. The input is the ParametriModulo rows, each identified by its Tag. The module
' kind in TipoModuloAttuale decides which tags are mandatory and which extra keys are written.
' Form-level collections (Alberi, DocumentiGalleria, Abbinamenti, SottoAbbinamenti,
' Raggruppamenti, Orari) and the script fields are folded into the same dictionary. The MODATT
' flag tells callers whether the saved parameters actually changed.
Imports System.Drawing.Printing
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports Ionic.Zip
Imports System.Runtime.InteropServices
Imports TXTextControl.DocumentServer.PDF
Imports NCalc
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports DevExpress.XtraCharts
Imports DevExpress.XtraVerticalGrid.Rows
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraSpreadsheet
Imports System.Media
Imports System.Net.Mail
Imports TXTextControl
Imports System.Security.Cryptography
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraSpreadsheet.Model
Imports DevExpress.Spreadsheet
Imports Newtonsoft.Json
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars

Partial Class FModulo
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Runs in three phases: per-kind validation that returns early with a translated error,
    ''' dictionary building over several passes of ParametriModulo, and a compare-and-store of the
    ''' JSON. Any exception in these phases is reported with its message, and the form stays open.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        Try

            ' Closing and posting the active editors of both grids commits any value still being
            ' typed, so the Properties.Value reads below see what is on screen and not the
            ' previous value.
            VGridControl1.CloseEditor()
            VGridControl2.CloseEditor()
            VGridControl1.PostEditor()
            VGridControl2.PostEditor()
            ' Each failed check shows one message and leaves the method before anything is
            ' written, so the row keeps its old parameters and the form stays open for correction.
            Select Case TipoModuloAttuale
                Case CDati.TipoModulo.Galleria

                    ' A gallery needs its image field chosen; an empty "immagine" row blocks
                    ' saving.
                    For Each Riga As EditorRow In ParametriModulo
                        If Riga.Tag = "immagine" Then
                            If Riga.Properties.Value = "" Then
                                MMain.FM.VisualizzaErrore(MMain.NT.TR("REQUESTFIELDIMAGE"))
                                Return
                            Else
                                Dim immagine As String = CStr(Riga.Properties.Value)
                            End If
                        End If
                    Next
                Case CDati.TipoModulo.Mappa
                    ' These two flags record whether latitude and longitude fields were both
                    ' chosen. That decides below whether the combined geographic position field is
                    ' still required.
                    Dim lat = False
                    Dim lng = False

                    ' The first pass only sets the flags. Rows may come in any order, so the
                    ' position check needs a full pass before it runs.
                    For Each Riga As EditorRow In ParametriModulo
                        If Riga.Tag = "latitudine" Then
                            If Riga.Properties.Value <> "" Then
                                lat = True
                            End If
                        End If
                        If Riga.Tag = "longitudine" Then
                            If Riga.Properties.Value <> "" Then
                                lng = True
                            End If
                        End If
                    Next
                    ' The second pass checks the position field and the two mandatory label
                    ' fields.
                    For Each Riga As EditorRow In ParametriModulo
                        If Riga.Tag = "posgeografica" Then
                            ' The position field is required only when latitude or longitude is
                            ' missing. For example, with latitude "Lat" and longitude empty, an
                            ' empty "posgeografica" row stops the save.
                            If Not lat = True Or Not lng = True Then
                                If Riga.Properties.Value = "" Then
                                    MMain.FM.VisualizzaErrore(MMain.NT.TR(""))
                                    Return
                                Else
                                    Dim posizione As String = CStr(Riga.Properties.Value)
                                End If
                            End If
                        End If
                        ' The label-colour field and the label field are both mandatory for maps,
                        ' whatever the coordinate setup.
                        If Riga.Tag = "etichette" Then
                            If Riga.Properties.Value = "" Then
                                MMain.FM.VisualizzaErrore(MMain.NT.TR("REQUESTFIELDCOLORLABEL"))
                                Return
                            Else
                                Dim etichette As String = CStr(Riga.Properties.Value)
                            End If
                        End If
                        If Riga.Tag = "etichetta" Then
                            If Riga.Properties.Value = "" Then
                                MMain.FM.VisualizzaErrore(MMain.NT.TR("REQUESTFIELDLABEL"))
                                Return
                            Else
                                Dim etichetta As String = CStr(Riga.Properties.Value)
                            End If
                        End If
                    Next
                ' For an agenda, the start and end field names are kept so they can be compared
                ' after the loop. Subject, description and all-day must also be filled.
                Case CDati.TipoModulo.Agenda
                    Dim start As String = ""
                    Dim [end] As String = ""
                    ' Every mandatory agenda row is tested on its own. The first empty one found
                    ' in grid order produces the only message shown.
                    For Each Riga As EditorRow In ParametriModulo
                        If Riga.Tag = "datainizio" Then
                            If Riga.Properties.Value = "" Then
                                MMain.FM.VisualizzaErrore(MMain.NT.TR("REQUESTFIELDDATASTART"))
                                Return
                            Else
                                start = Riga.Properties.Value
                            End If
                        End If
                        If Riga.Tag = "datafine" Then
                            If Riga.Properties.Value = "" Then
                                MMain.FM.VisualizzaErrore(MMain.NT.TR("REQUESTFIELDDATAEND"))
                                Return
                            Else
                                [end] = Riga.Properties.Value
                            End If
                        End If
                        If Riga.Tag = "oggetto" Then
                            If Riga.Properties.Value = "" Then
                                MMain.FM.VisualizzaErrore(MMain.NT.TR("REQUESTFIELDSUBJECT"))
                                Return
                            End If
                        End If
                        If Riga.Tag = "descrizione" Then
                            If Riga.Properties.Value = "" Then
                                MMain.FM.VisualizzaErrore(MMain.NT.TR("REQUESTFIELDDESC"))
                                Return
                            End If
                        End If
                        If Riga.Tag = "tuttoilgiorno" Then
                            If Riga.Properties.Value = "" Then
                                MMain.FM.VisualizzaErrore(MMain.NT.TR("REQUESTFIELDALLDAY"))
                                Return
                            End If
                        End If
                    Next
                    ' The start and end must be different fields; choosing "Data" for both is
                    ' rejected. If neither row exists, both stay "" and this check also fires.
                    If start = [end] Then
                        MMain.FM.VisualizzaErrore(MMain.NT.TR("SAMEFIELDDATA"))
                        Return
                    End If
            End Select

            ' Keys are added with Dictionary.Add, which throws on a duplicate key. So if two rows
            ' carry the same tag, the catch block reports the error and nothing is saved.
            Dim d As New Dictionary(Of String, Object)
            ' The language is read from row2, outside ParametriModulo, and is written for every
            ' module kind.
            d.Add("language", row2.Properties.Value)
            ' Subtitle, value, cell style and tree settings are stored only for these five module
            ' kinds. The other kinds get none of these keys.
            If TipoModuloAttuale = CDati.TipoModulo.Documento Or TipoModuloAttuale = CDati.TipoModulo.Agenda Or TipoModuloAttuale = CDati.TipoModulo.Anagrafica Or TipoModuloAttuale = CDati.TipoModulo.Mappa Or TipoModuloAttuale = CDati.TipoModulo.Galleria Then
                For Each Riga As EditorRow In ParametriModulo
                    If Riga.Tag = "campisottotitolo" Then
                        d.Add("subtitle", Riga.Properties.Value)

                    End If
                    If Riga.Tag = "campivalore" Then
                        d.Add("value", Riga.Properties.Value)
                    End If

                    ' The cell style is stored as a number, not as its on-screen text. The choice
                    ' is compared against the translated labels, so "STANDARD" gives 0 and
                    ' "1COLUMN" to "6COLUMN" give 1 to 6.
                    If Riga.Tag = "stilecella" Then
                        Dim campo = Riga.Properties.Value
                        ' If the value matches none of the translated labels, no SCELL key is
                        ' written at all.
                        If campo = MMain.NT.TR("STANDARD") Then
                            d.Add("SCELL", 0)
                        ElseIf campo = MMain.NT.TR("1COLUMN") Then
                            d.Add("SCELL", 1)
                        ElseIf campo = MMain.NT.TR("2COLUMN") Then
                            d.Add("SCELL", 2)
                        ElseIf campo = MMain.NT.TR("3COLUMN") Then
                            d.Add("SCELL", 3)
                        ElseIf campo = MMain.NT.TR("4COLUMN") Then
                            d.Add("SCELL", 4)
                        ElseIf campo = MMain.NT.TR("5COLUMN") Then
                            d.Add("SCELL", 5)
                        ElseIf campo = MMain.NT.TR("6COLUMN") Then
                            d.Add("SCELL", 6)
                        End If
                    End If

                    ' The TREE list is added first. So the key is present, holding an empty list,
                    ' when no tree is chosen or none of Alberi matches.
                    If Riga.Tag = "albero" Then
                        Dim TRE As New List(Of String)
                        d.Add("TREE", TRE)

                        ' Each Alberi entry is indexed by position: element 0 is compared with the
                        ' chosen value and element 1 is stored. The list then holds that element
                        ' followed by the chosen value in brackets.
                        If Not Riga.Properties.Value = "" Then
                            ' Only the first matching tree is used; Exit For stops the search
                            ' there.
                            For Each x As Object In Alberi
                                If x(0) = Riga.Properties.Value Then
                                    TRE.Add(x(1))
                                    TRE.Add("[" & Riga.Properties.Value & "]")
                                    d("TREE") = TRE
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                Next
            End If

            ' These keys are written for every module kind, whenever the matching tag row exists.
            For Each Riga As EditorRow In ParametriModulo


                ' Field references are wrapped in square brackets, so "DataDoc" is stored as
                ' "[DataDoc]". An empty choice is stored as "" rather than "[]".
                If Riga.Tag = "campodata" Then
                    If Not Riga.Properties.Value = "" Then
                        d.Add("TOTDATA", "[" & Riga.Properties.Value & "]")
                    Else
                        d.Add("TOTDATA", "")
                    End If

                End If
                ' The SQL filter texts are stored exactly as typed, without brackets.
                If Riga.Tag = "filtrosql" Then
                    d.Add("FSQL", Riga.Properties.Value)

                End If
                If Riga.Tag = "filtrosqlvista" Then
                    d.Add("FSQLV", Riga.Properties.Value)

                End If
                If Riga.Tag = "filtrosqlnegativo" Then
                    d.Add("FSQLN", Riga.Properties.Value)

                End If
                If Riga.Tag = "filtrosqlpositivo" Then
                    d.Add("FSQLP", Riga.Properties.Value)

                End If
                ' The positive, total and negative field references follow the same rule as the
                ' date field: bracketed when set, "" when empty.
                If Riga.Tag = "campopositivo" Then
                    If Not Riga.Properties.Value = "" Then
                        d.Add("FIELDP", "[" & Riga.Properties.Value & "]")
                    Else
                        d.Add("FIELDP", "")
                    End If
                End If
                If Riga.Tag = "campototale" Then
                    If Not Riga.Properties.Value = "" Then
                        d.Add("FIELDT", "[" & Riga.Properties.Value & "]")
                    Else
                        d.Add("FIELDT", "")
                    End If
                End If
                If Riga.Tag = "titolototale" Then
                    d.Add("TEXTTOT", Riga.Properties.Value)

                End If
                If Riga.Tag = "titolopositivo" Then
                    d.Add("TEXTP", Riga.Properties.Value)

                End If
                If Riga.Tag = "camponegativo" Then
                    If Not Riga.Properties.Value = "" Then
                        d.Add("FIELDN", "[" & Riga.Properties.Value & "]")
                    Else
                        d.Add("FIELDN", "")
                    End If
                End If
                If Riga.Tag = "titolonegativo" Then
                    d.Add("TEXTN", Riga.Properties.Value)

                End If
                ' Unlike the fields above, LDATE is always bracketed, so an empty choice becomes
                ' "[]".
                If Riga.Tag = "etichette" Then
                    d.Add("LDATE", "[" & Riga.Properties.Value & "]")
                End If

            Next
            ' The second switch adds the keys that belong to one module kind only. Kinds with no
            ' case here keep just the common keys.
            Select Case TipoModuloAttuale
                Case CDati.TipoModulo.Galleria, CDati.TipoModulo.CatalogoPDF
                    ' Gallery and PDF catalogue share one set of order and user-value settings.
                    ' Names ending in "field…" are bracketed as field references; table names,
                    ' conditions and labels are stored as typed.
                    For Each Riga As EditorRow In ParametriModulo
                        If Riga.Tag = "etichettagal" Then
                            d.Add("DOB", "[" & Riga.Properties.Value & "]")
                        End If
                        If Riga.Tag = "immagine" Then
                            d.Add("CPIM", "[" & Riga.Properties.Value & "]")
                        End If
                        If Riga.Tag = "oo_tablename" Then
                            d.Add("oo_tablename", Riga.Properties.Value)
                        End If
                        If Riga.Tag = "search_script" Then
                            d.Add("search_script", Riga.Properties.Value)
                        End If
                        If Riga.Tag = "search_label" Then
                            d.Add("search_label", Riga.Properties.Value)
                        End If
                        If Riga.Tag = "search_placeholder" Then
                            d.Add("search_placeholder", Riga.Properties.Value)
                        End If
                        If Riga.Tag = "oo_rowtablename" Then
                            d.Add("oo_rowtablename", Riga.Properties.Value)
                        End If
                        If Riga.Tag = "oo_stepqta" Then
                            d.Add("oo_stepqta", Riga.Properties.Value)
                        End If
                        If Riga.Tag = "oo_freeqta" Then
                            d.Add("oo_freeqta", Riga.Properties.Value)
                        End If


                        If Riga.Tag = "oo_fieldgguid" Then
                            d.Add("oo_fieldgguid", "[" & Riga.Properties.Value & "]")
                        End If
                        If Riga.Tag = "oo_fieldqta" Then
                            d.Add("oo_fieldqta", "[" & Riga.Properties.Value & "]")
                        End If

                        If Riga.Tag = "oo_sectable" Then
                            d.Add("oo_sectable", Riga.Properties.Value)
                        End If

                        If Riga.Tag = "oo_seccond" Then
                            d.Add("oo_seccond", Riga.Properties.Value)
                        End If

                        If Riga.Tag = "oo_campivalore" Then
                            d.Add("oo_value", Riga.Properties.Value)
                        End If

                        If Riga.Tag = "oo_campisottotitolo" Then
                            d.Add("oo_subtitle", Riga.Properties.Value)
                        End If

                        If Riga.Tag = "oo_scriptcarticon" Then
                            d.Add("oo_scriptcarticon", Riga.Properties.Value)
                        End If

                        If Riga.Tag = "user_valuetable" Then
                            d.Add("user_valuetable", Riga.Properties.Value)
                        End If
                        If Riga.Tag = "user_fieldgguid" Then
                            d.Add("user_fieldgguid", "[" & Riga.Properties.Value & "]")
                        End If
                        If Riga.Tag = "user_fieldfrom" Then
                            d.Add("user_fieldfrom", "[" & Riga.Properties.Value & "]")
                        End If
                        If Riga.Tag = "user_fieldto" Then
                            d.Add("user_fieldto", "[" & Riga.Properties.Value & "]")
                        End If
                        If Riga.Tag = "user_fieldvalue" Then
                            d.Add("user_fieldvalue", Riga.Properties.Value)
                        End If
                        If Riga.Tag = "user_fieldvaluevar" Then
                            d.Add("user_fieldvaluevar", Riga.Properties.Value)
                        End If

                        ' The cart and quantity scripts come from the form's ScriptCarrello and
                        ' ScriptQta values, not from the grid row. The row only has to be present
                        ' for the key to be written.
                        If Riga.Tag = "oo_scriptcarrello" Then
                            d.Add("oo_scriptcart", ScriptCarrello)
                        End If

                        If Riga.Tag = "oo_scriptqta" Then
                            d.Add("oo_scriptqta", ScriptQta)
                        End If

                        If Riga.Tag = "oo_fieldfilter" Then
                            d.Add("oo_fieldfilter", Riga.Properties.Value)
                        End If

                        If Riga.Tag = "oo_tableimages" Then
                            d.Add("oo_tableimages", Riga.Properties.Value)
                        End If
                        If Riga.Tag = "oo_fieldtableimages" Then
                            d.Add("oo_fieldtableimages", "[" & Riga.Properties.Value & "]")
                        End If

                    Next
                    ' Each entry of DocumentiGalleria becomes one JSON object. Every entry must
                    ' hold all six keys read below, or the lookup throws and the save is aborted
                    ' with its message.
                    Dim arrayJson = New Newtonsoft.Json.Linq.JArray

                    ' The CStr calls turn the five table, field and script values into plain
                    ' strings before they go into the JSON object.
                    For Each oo_document As Dictionary(Of String, Object) In DocumentiGalleria
                        Dim ogg = New Newtonsoft.Json.Linq.JObject
                        ogg.Add("oo_tablename", CStr(oo_document("oo_tablename")))
                        ogg.Add("oo_rowtablename", CStr(oo_document("oo_rowtablename")))
                        ogg.Add("oo_fieldgguid", CStr(oo_document("oo_fieldgguid")))
                        ogg.Add("oo_fieldqta", CStr(oo_document("oo_fieldqta")))
                        ogg.Add("oo_scriptcart", CStr(oo_document("oo_scriptcart")))

                        Dim oo_matchs = New Newtonsoft.Json.Linq.JArray
                        ' An entry's oo_match and oo_secmatch lists are turned into arrays of
                        ' {FROM, TO} objects. Each pair dictionary must contain both keys.
                        For Each oo_match As Dictionary(Of String, String) In oo_document("oo_match")
                            Dim ogg2 = New Newtonsoft.Json.Linq.JObject
                            ogg2.Add("FROM", oo_match("FROM"))
                            ogg2.Add("TO", oo_match("TO"))
                            oo_matchs.Add(ogg2)
                        Next
                        ogg.Add("oo_match", oo_matchs)

                        Dim oo_secmatchs = New Newtonsoft.Json.Linq.JArray
                        For Each oo_match As Dictionary(Of String, String) In oo_document("oo_secmatch")
                            Dim ogg2 = New Newtonsoft.Json.Linq.JObject
                            ogg2.Add("FROM", oo_match("FROM"))
                            ogg2.Add("TO", oo_match("TO"))
                            oo_secmatchs.Add(ogg2)
                        Next
                        ogg.Add("oo_secmatch", oo_secmatchs)

                        arrayJson.Add(ogg)
                    Next

                    d.Add("oo_documents", arrayJson)

                    ' The form-level Abbinamenti and SottoAbbinamenti are written the same way as
                    ' top-level oo_match and oo_secmatch arrays, apart from the per-document ones
                    ' above.
                    Dim arrayJson2 = New Newtonsoft.Json.Linq.JArray

                    For Each oo_match As Dictionary(Of String, String) In Abbinamenti
                        Dim ogg = New Newtonsoft.Json.Linq.JObject
                        ogg.Add("FROM", oo_match("FROM"))
                        ogg.Add("TO", oo_match("TO"))
                        arrayJson2.Add(ogg)
                    Next

                    d.Add("oo_match", arrayJson2)

                    Dim arrayJson3 = New Newtonsoft.Json.Linq.JArray

                    ' An empty SottoAbbinamenti still writes oo_secmatch, as an empty array.
                    For Each oo_match As Dictionary(Of String, String) In SottoAbbinamenti
                        Dim ogg = New Newtonsoft.Json.Linq.JObject
                        ogg.Add("FROM", oo_match("FROM"))
                        ogg.Add("TO", oo_match("TO"))
                        arrayJson3.Add(ogg)
                    Next

                    d.Add("oo_secmatch", arrayJson3)


                Case CDati.TipoModulo.Mappa
                    ' Every map field reference is bracketed, even when empty. Validation above
                    ' already rejected an empty label, label colour or needed position.
                    For Each Riga As EditorRow In ParametriModulo

                        If Riga.Tag = "posgeografica" Then
                            d.Add("CPGPS", "[" & Riga.Properties.Value & "]")
                        End If

                        If Riga.Tag = "etichette" Then
                            d.Add("LMAP", "[" & Riga.Properties.Value & "]")
                        End If

                        If Riga.Tag = "etichetta" Then
                            d.Add("CPTXT", "[" & Riga.Properties.Value & "]")
                        End If

                        If Riga.Tag = "latitudine" Then
                            d.Add("LAT", "[" & Riga.Properties.Value & "]")
                        End If

                        If Riga.Tag = "longitudine" Then
                            d.Add("LNG", "[" & Riga.Properties.Value & "]")
                        End If
                    Next

                Case CDati.TipoModulo.Agenda
                    ' The user-visibility check value is stored raw; the date, subject,
                    ' description and all-day fields are bracketed field references.
                    For Each Riga As EditorRow In ParametriModulo
                        If Riga.Tag = "checkutente" Then
                            d.Add("viewuserapp", Riga.Properties.Value)
                        End If
                        If Riga.Tag = "datainizio" Then
                            d.Add("DSTART", "[" & Riga.Properties.Value & "]")
                        End If
                        If Riga.Tag = "datafine" Then
                            d.Add("DEND", "[" & Riga.Properties.Value & "]")
                        End If
                        If Riga.Tag = "oggetto" Then
                            d.Add("DOB", "[" & Riga.Properties.Value & "]")
                        End If
                        If Riga.Tag = "descrizione" Then
                            d.Add("DDES", "[" & Riga.Properties.Value & "]")
                        End If
                        If Riga.Tag = "tuttoilgiorno" Then
                            d.Add("ADAY", "[" & Riga.Properties.Value & "]")
                        End If
                        ' The grouping is stored as the Raggruppamenti value whose key equals the
                        ' chosen text. If no key matches, DGROUP is left out.
                        If Riga.Tag = "raggruppo" Then
                            ' The key list is copied before the loop, and the matching value is
                            ' read through the dictionary indexer.
                            Dim gg As New List(Of String)(Raggruppamenti.Keys)
                            For Each k In gg
                                If k = Riga.Properties.Value Then
                                    d.Add("DGROUP", Raggruppamenti(k))
                                End If
                            Next
                        End If
                    Next
                    ' The agenda's time settings come from the form-level Orari and are added
                    ' whether or not any grid row refers to them.
                    d.Add("TIME", Orari)

                Case CDati.TipoModulo.WebView
                    ' The HTML field is bracketed as a field reference. The record id, link and
                    ' literal HTML are stored as typed, and the script comes from ScriptWeb.
                    For Each Riga As EditorRow In ParametriModulo
                        If Riga.Tag = "webview_htmlfield" Then
                            d.Add("webview_htmlfield", "[" & Riga.Properties.Value & "]")
                        End If

                        If Riga.Tag = "webview_recordgguid" Then
                            d.Add("webview_recordgguid", Riga.Properties.Value)
                        End If

                        ' As with the cart script, the row only gates the key, and the stored text
                        ' is the form's ScriptWeb value.
                        If Riga.Tag = "webview_script" Then
                            d.Add("webview_script", ScriptWeb)
                        End If

                        If Riga.Tag = "webview_link" Then
                            d.Add("webview_link", Riga.Properties.Value)
                        End If
                        If Riga.Tag = "webview_html" Then
                            d.Add("webview_html", Riga.Properties.Value)
                        End If
                    Next

            End Select

            ' The JArray values serialize as nested JSON arrays and objects, so the whole
            ' configuration becomes a single string.
            Dim json = JsonConvert.SerializeObject(d)

            ' The new JSON is compared with the stored one as text. Only a change rewrites param,
            ' raises the NN flag and sets MODATT; saving unchanged settings leaves the row
            ' untouched and MODATT False.
            If Riga("param") <> json Then
                MODATT = True
                Riga("param") = json
                Riga("NN") = True
            Else
                MODATT = False
            End If

            ' Assigning ItemArray writes the edited row's values, the new param included, into
            ' _RigaModulo before the form closes.
            _RigaModulo.ItemArray = Riga.ItemArray
            Me.Close()
        Catch ex As Exception
            ' Errors from the lookups, duplicate keys or serialization end up here. Their message
            ' is shown and the form stays open.
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

End Class
