' Holds application-wide state for the program, such as proxy and download options, file paths,
' database connections, translations, accounts and buffers for copied rows, together with two
' helpers. SistemaDizionario turns data that arrives as Newtonsoft JSON tokens or MoonSharp Lua
' tables into plain .NET dictionaries, lists, numbers and strings. It recurses into nested values
' so the whole tree ends up in that form. InizializzaHelpLUA builds the heading labels of a Lua
' help panel inside a DevExpress scrollable container and hands two of them back to the caller
' through ByRef parameters.
Imports System.Data.OleDb
Imports DevExpress.XtraEditors
Imports MoonSharp.Interpreter
Imports Newtonsoft.Json.Linq
Imports System.Linq

Partial Friend Class CPocketSell

    Public MailEsterna As IMailE
    Public Property SINCRONIZZO As Boolean
        Get
            Return _SINCRONIZZO
        End Get
        Set(value As Boolean)
            _SINCRONIZZO = value
        End Set
    End Property

    Public Proxy As String
    Public ScaricaBeta As Integer
    Public ScaricaAggiornamenti As Integer
    Public PortaProxy As String
    Public UserProxy As String
    Public PassProxy As String
    Public ContaCloud As Integer
    Public UtenteIterno As Integer
    Public DatiSwitch As New Dictionary(Of String, Object)
    Public SalvaFileInDB As Boolean
    Public PercorsoFileStandard As String
    Public ScaricaFileSubito As Boolean
    Public DimensioneThumb As Integer
    Public CreaThumb As Boolean
    Public BloccaSalvataggioFile As Boolean

    Public RigheCopiate As New List(Of System.Data.DataRow)
    ''' <summary>
    ''' Each entry is itself a list of rows, and each row maps string keys to values.
    ''' </summary>
    Public RigheTabelleCopiate As New List(Of List(Of Dictionary(Of String, Object)))
    Public TabellaCopiata As String


    Private _PercorsoDesktop As String
    Private _PercorsoRewind As String
    Private _PercorsoProgramma As String
    Public VolumeProgramma As String
    Public PercorsoTemp As String
    Public PercorsoTempUpdate As String
    Public PercorsoDataBase As String
    Public PercorsoReport As String
    Public PercorsoTool As String
    Public SuffissoRighe As String = "_rows"
    Public SuperU As Boolean

    Public SuperW As Boolean

    Public Sistema As CSistema
    Public Dett As Boolean
    Public CNMCP As OleDbConnection
    Public CNPRINTER As OleDbConnection

    Public Valuta As String
    Public SeparatoreDecimale As String

    Private _Localita As String
    Private _Lingua As String
    Private Traduzioni As Dictionary(Of String, String)

    Private TraduzioniInterne As Dictionary(Of String, String)
    Public TraduzioniDataBase As Dictionary(Of String, String)

    Public AccountMCP As Dictionary(Of String, CSettaggi)
    Public AccountAttuale As String
    Public AccountDefault As String
    Public DBDefault As String
    Public IDAnonimo As String
    Public SerialePC As String
    Private RimpiazzaCaratteri As New Dictionary(Of String, String)
    Public Lingue As New List(Of String)
    ''' <summary>
    ''' Contiene l'elenco di tutti i tipi di script presenti sul programma.
    ''' La chiave rappresenta il codice id mentre il valore è composto da: Il nome dello script oppure il nome e il percorso
    ''' </summary>
    Public ListaTipiScript As New Dictionary(Of Integer, Object())
    Private ElencoComandiLUA As Dictionary(Of String, List(Of TipComandoLua))
    Public GlossarioComandiLUA As Newtonsoft.Json.Linq.JObject
''' <summary>
''' Dizionario is untyped and indexed late-bound. A dictionary is converted in place, while a
''' JObject, DynValue or Table is replaced by a new object. Any other input, including Nothing or a
''' plain string, comes back unchanged.
''' </summary>
Function SistemaDizionario(Dizionario)
    If TypeOf Dizionario Is Dictionary(Of String, Object) Then
        ' The loop runs over a copy of the keys so that values can be replaced while it runs.
        For Each Elemento In New List(Of String)(CType(Dizionario, Dictionary(Of String, Object)).Keys)
            If TypeOf Dizionario(Elemento) Is JObject Then
                ' The checks below are separate Ifs, not ElseIf, so a value already converted here
                ' simply fails the later type tests.
                Dizionario(Elemento) = SistemaDizionario(DirectCast(Dizionario(Elemento), JObject).ToObject(Of Dictionary(Of String, Object)))
            End If
            If TypeOf Dizionario(Elemento) Is JArray Then
                ' An array made only of objects becomes a list of dictionaries; any other array
                ' becomes a list of its values.
                If DirectCast(Dizionario(Elemento), JArray).All(Function(x) TypeOf x Is JObject) Then
                    ' An empty array also passes the All test and becomes an empty list of
                    ' dictionaries.
                    Dim Temp = New List(Of Dictionary(Of String, Object))
                    For Each Temp2 As JObject In Dizionario(Elemento)
                        Temp.Add(SistemaDizionario(Temp2))
                    Next
                    Dizionario(Elemento) = Temp
                Else
                    ' Mixed or scalar arrays are handed to Json.NET's own conversion and are not
                    ' walked further.
                    Dizionario(Elemento) = DirectCast(Dizionario(Elemento), JArray).ToObject(Of List(Of Object))()
                End If
            End If
            If TypeOf Dizionario(Elemento) Is DateTime Then
                Dim TEMPOR = CType(Dizionario(Elemento), DateTime)
                TEMPOR.IsDaylightSavingTime()
                ' Stored as whole seconds from midnight of 1 January 1970, taken as the value
                ' stands. For example, 1970-01-01 01:00:00 becomes 3600.
                Dizionario(Elemento) = DateDiff(DateInterval.Second, New Date(1970, 1, 1), TEMPOR)
            End If
            ' This is the same table handling as the standalone Table branch further down, applied
            ' to a value nested in a dictionary.
            If TypeOf Dizionario(Elemento) Is MoonSharp.Interpreter.Table Then
                Dim Temp = New Dictionary(Of String, Object)
                Dim MiaTable1 = False
                Dim TableMia = CType((Dizionario(Elemento)), MoonSharp.Interpreter.Table)
                For ig As Integer = 0 To TableMia.Values.Count - 1
                    ' A single string key anywhere in the table is enough to make the result a
                    ' dictionary rather than a list.
                    If TableMia.Keys(ig).Type = DataType.String Then
                        MiaTable1 = True
                    End If
                    Dim Valore = TableMia.Values(ig)
                    If Valore.Type = DataType.Table Then
                        ' Nested tables recurse with the DynValue, which lands in the DynValue
                        ' branch, so they always come back as dictionaries even when their keys
                        ' are numeric.
                        Temp.Add(Replace(TableMia.Keys(ig).ToString, """", ""), SistemaDizionario(Valore))
                    ElseIf Valore.Type = DataType.Number Then
                        Temp.Add(Replace(TableMia.Keys(ig).ToString, """", ""), Valore.Number)
                    ElseIf Valore.Type = DataType.Boolean Then
                        Temp.Add(Replace(TableMia.Keys(ig).ToString, """", ""), Valore.Boolean)
                    Else
                        Temp.Add(Replace(TableMia.Keys(ig).ToString, """", ""), Valore.String)
                    End If
                Next
                ' With only non-string keys, the keys are dropped and the values are kept in the
                ' table's enumeration order. For example, Lua {10, 20} becomes a list holding 10.0
                ' and 20.0.
                If MiaTable1 = True Then
                    Dizionario(Elemento) = Temp
                Else
                    Dim t = New List(Of Object)
                    For Each kvp As Object In Temp.Values
                        t.Add(kvp)
                    Next
                    Dizionario(Elemento) = t
                End If

            End If
        Next
    ElseIf TypeOf Dizionario Is JObject Then
        ' The JObject is first turned into a dictionary and that dictionary is normalised. The
        ' result becomes the return value.
        Dizionario = SistemaDizionario(CType(Dizionario, JObject).ToObject(Of Dictionary(Of String, Object)))
        SistemaDizionario(Dizionario)
    ElseIf TypeOf Dizionario Is MoonSharp.Interpreter.DynValue Then
        Dim Temp = New Dictionary(Of String, Object)
        Dim TMP = CType(Dizionario, MoonSharp.Interpreter.DynValue)
        ' Unlike the Table branch, this always builds a dictionary. Lua {5, 6} becomes keys "1"
        ' and "2" with values 5.0 and 6.0.
        For ig As Integer = 0 To TMP.Table.Values.Count - 1
            Dim Valore = TMP.Table.Values(ig)
            If Valore.Type = DataType.Table Then
                Temp.Add(Replace(TMP.Table.Keys(ig).ToString, """", ""), SistemaDizionario(Valore))
            ElseIf Valore.Type = DataType.Number Then
                Temp.Add(Replace(TMP.Table.Keys(ig).ToString, """", ""), Valore.Number)
            ElseIf Valore.Type = DataType.Boolean Then
                Temp.Add(Replace(TMP.Table.Keys(ig).ToString, """", ""), Valore.Boolean)
            Else
                Temp.Add(Replace(TMP.Table.Keys(ig).ToString, """", ""), Valore.String)
            End If
        Next
        Dizionario = Temp
    ElseIf TypeOf Dizionario Is MoonSharp.Interpreter.Table Then
        Dim Temp = New Dictionary(Of String, Object)
        Dim MiaTable1 = False
        Dim TableMia = CType(Dizionario, MoonSharp.Interpreter.Table)
        ' Keys are the key values' text with double quotes removed. Dictionary.Add throws
        ' ArgumentException if two keys give the same text, such as the number 1 and the string
        ' "1".
        For ig As Integer = 0 To TableMia.Values.Count - 1
            If TableMia.Keys(ig).Type = DataType.String Then
                MiaTable1 = True
            End If
            Dim Valore = TableMia.Values(ig)
            If Valore.Type = DataType.Table Then
                Temp.Add(Replace(TableMia.Keys(ig).ToString, """", ""), SistemaDizionario(Valore))
            ElseIf Valore.Type = DataType.Number Then
                ' Lua numbers arrive as Double, so integers from scripts come out as Double
                ' values.
                Temp.Add(Replace(TableMia.Keys(ig).ToString, """", ""), Valore.Number)
            ElseIf Valore.Type = DataType.Boolean Then
                Temp.Add(Replace(TableMia.Keys(ig).ToString, """", ""), Valore.Boolean)
            Else
                Temp.Add(Replace(TableMia.Keys(ig).ToString, """", ""), Valore.String)
            End If
        Next
        If MiaTable1 = True Then
            Dizionario = Temp
        Else
            ' Only the values survive here, so any gaps or ordering in the numeric keys are not
            ' kept.
            Dim t = New List(Of Object)
            For Each kvp As Object In Temp.Values
                t.Add(kvp)
            Next
            Dizionario = t
        End If
    End If
    ' Callers must use this return value, because the converted object may be a different instance
    ' from the one passed in.
    Return Dizionario
End Function


    ''' <summary>
    ''' Usata in tutti i campi STR
    ''' </summary>
    Public Sub InizializzaHelpLUA(Contenitore As XtraScrollableControl, ByRef Etichetta_Oggetto As Label, ByRef Etichetta_Metodo As Label, ControlliHelp As List(Of Control))
        'Oggetto
        Etichetta_Oggetto = New Label
        ' AutoSize is off so the label keeps the width set below instead of shrinking to its text.
        Etichetta_Oggetto.AutoSize = False
        Etichetta_Oggetto.Font = New Font("Arial", 12, FontStyle.Bold)
        Etichetta_Oggetto.Top = 10
        Etichetta_Oggetto.ForeColor = Color.SlateGray
        Etichetta_Oggetto.Left = 10

        ' The width is computed once from the container. It leaves the 10-pixel left margin plus
        ' 20 pixels on the right and does not follow later resizing.
        Etichetta_Oggetto.Width = Contenitore.Width - 30
        Contenitore.Controls.Add(Etichetta_Oggetto)

        Etichetta_Metodo = New Label
        Etichetta_Metodo.AutoSize = False
        Etichetta_Metodo.Font = New Font("Arial", 12, FontStyle.Bold)
        Etichetta_Metodo.Cursor = Cursors.Hand
        ' Stacked 5 pixels below the bottom of the object label, so it depends on that label's
        ' height being final at this point.
        Etichetta_Metodo.Top = Etichetta_Oggetto.Top + Etichetta_Oggetto.Height + 5
        Etichetta_Metodo.Left = 10
        Etichetta_Metodo.Width = Contenitore.Width - 30
        Contenitore.Controls.Add(Etichetta_Metodo)

        Dim EtichettaInterna = New Label
        EtichettaInterna.Left = 10
        EtichettaInterna.Width = 260
        EtichettaInterna.AutoSize = False
        EtichettaInterna.Height = 50
        ' The text comes from MMain.NT.TR with the key SELECTLUAHELP.
        EtichettaInterna.Text = MMain.NT.TR("SELECTLUAHELP")
        EtichettaInterna.TextAlign = ContentAlignment.MiddleCenter
        ' This label is placed 50 pixels below the method label, and its 50-pixel height with
        ' centred alignment leaves room for a short prompt.
        EtichettaInterna.Top = Etichetta_Metodo.Top + Etichetta_Metodo.Height + 50
        Contenitore.Controls.Add(EtichettaInterna)
        ' Only this prompt label goes into the caller's ControlliHelp list. The two heading labels
        ' are reached through the ByRef parameters instead.
        ControlliHelp.Add(EtichettaInterna)

    End Sub
End Class
