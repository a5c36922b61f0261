' Stand-in for TX Text Control (TXTextControl): enums, fields, images, tables, frames and bars.
' Covers only what Zenrerex calls; written from the program's callers.
Imports System.IO

Namespace TXTextControl

    Public Enum BinaryStreamType
        InternalFormat
        InternalUnicodeFormat
        RichTextFormat
        HTMLFormat
        RTF
    End Enum
    Public Enum StringStreamType
        RichTextFormat
        HTMLFormat
        PlainText
    End Enum
    Public Enum StreamType
        InternalFormat
        InternalUnicodeFormat
        RichTextFormat
        HTMLFormat
        MSWord
        AdobePDF
        PlainText
    End Enum
    Public Enum ViewMode
        Normal
        PageView
        Draft
        WebLayout
        PageLayout
        Editing
        PrintLayoutExtendedHiddenTextBoundaries
    End Enum
    Public Enum MeasuringUnit
        Inch
        Millimeter
        Centimeter
    End Enum
    Public Enum AppendSettings
        AutoFormat
        Merge
        RetainPageOptions
        AllowOverwriteDocumentProperties
    End Enum
    Public Enum ImageInsertionMode
        AsCharacter
        AboveTheText
    End Enum
    Public Enum TextFrameInsertionMode
        AboveTheText
    End Enum
    Public Enum TableAddPosition
        Before
        After
    End Enum
    Public Enum EditMode
        ReadAndWrite
        ReadAndSelect
    End Enum
    Public Enum FindOptions
        NoMessageBox
    End Enum
    Public Enum RulerBarAlignment
        HorizontalRuler
        VerticalRuler
    End Enum

    ''' <summary>A named range of the document (0-based StartIndex; Start is 1-based as the callers read it).</summary>
    Public Class TextField
        Friend Owner As TextControl
        Friend StartIndex As Integer
        Friend Len As Integer
        Private _text As String = ""
        Friend Sub Stacca()
            _text = Text : Owner = Nothing
        End Sub
        Public Property Name As String = ""
        Public Property Editable As Boolean = True
        Public Property DoubledInputPosition As Boolean
        Public Property ShowActivated As Boolean
        Public ReadOnly Property Start As Integer
            Get
                Return StartIndex + 1
            End Get
        End Property
        Public ReadOnly Property Length As Integer
            Get
                Return Len
            End Get
        End Property
        Public Property Text As String
            Get
                If Owner Is Nothing Then Return _text
                Return Owner.TestoDa(StartIndex, Len)
            End Get
            Set(value As String)
                If value Is Nothing Then value = ""
                _text = value
                If Owner IsNot Nothing Then Owner.SostituisciCampo(Me, value)
            End Set
        End Property
    End Class

    Public Class TextFieldCollection
        Implements IEnumerable
        Friend Lista As New List(Of TextField)
        Private ReadOnly Owner As TextControl
        Friend Sub New(o As TextControl)
            Owner = o
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Lista.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(i As Integer) As TextField
            Get
                Return Lista(i)
            End Get
        End Property
        ''' <summary>Inserts the field's text at the input position.</summary>
        Public Function Add(f As TextField) As Boolean
            Owner.InserisciCampo(f, Owner.SelectionStart)
            Return True
        End Function
        Public Function Remove(f As TextField, Optional keepText As Boolean = False) As Boolean
            If Not Lista.Contains(f) Then Return False
            Lista.Remove(f)
            f.Stacca()
            If Not keepText Then Owner.Sostituisci(f.StartIndex, f.Len, "")
            Return True
        End Function
        ''' <summary>The field at the input position.</summary>
        Public Function GetItem() As TextField
            Dim p = Owner.SelectionStart
            Return Lista.FirstOrDefault(Function(f) p >= f.StartIndex AndAlso p <= f.StartIndex + f.Len)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Lista.GetEnumerator()
        End Function
    End Class

    Public Class Image
        Private _img As System.Drawing.Image
        Public Sub New(img As System.Drawing.Image)
            _img = img
        End Sub
        Public Property Name As String = ""
        Public Property Location As Point
        Public Property HorizontalScaling As Integer = 100
        Public Property VerticalScaling As Integer = 100
        Public Property InsertionMode As ImageInsertionMode
        Public Property TextPosition As Integer
        Friend ReadOnly Property Immagine As System.Drawing.Image
            Get
                Return _img
            End Get
        End Property
        ''' <summary>Size in twips (15 per pixel).</summary>
        Public ReadOnly Property Size As Size
            Get
                If _img Is Nothing Then Return Size.Empty
                Return New Size(_img.Width * 15, _img.Height * 15)
            End Get
        End Property
        ' In files importing TXTextControl, Image names this class: it converts to and from System.Drawing.Image.
        Public Shared Widening Operator CType(i As System.Drawing.Image) As Image
            Return If(i Is Nothing, Nothing, New Image(i))
        End Operator
        Public Shared Widening Operator CType(i As Image) As System.Drawing.Image
            Return If(i Is Nothing, Nothing, i.Immagine)
        End Operator
        Public Shared Function FromStream(s As Stream, Optional useEmbeddedColorManagement As Boolean = False) As System.Drawing.Image
            Return System.Drawing.Image.FromStream(s, useEmbeddedColorManagement)
        End Function
    End Class

    Public Class TXImageCollection
        Implements IEnumerable
        Friend Lista As New List(Of Image)
        Public ReadOnly Property Count As Integer
            Get
                Return Lista.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(i As Integer) As Image
            Get
                Return Lista(i)
            End Get
        End Property
        Public Function Add(img As Image, textPosition As Integer) As Boolean
            img.TextPosition = textPosition : img.InsertionMode = ImageInsertionMode.AsCharacter
            Lista.Add(img)
            Return True
        End Function
        Public Function Add(img As Image, location As Point, mode As ImageInsertionMode) As Boolean
            img.Location = location : img.InsertionMode = mode
            Lista.Add(img)
            Return True
        End Function
        Public Function Remove(img As Image) As Boolean
            Return Lista.Remove(img)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Lista.GetEnumerator()
        End Function
    End Class

    Public Class ImageEventArgs
        Inherits EventArgs
        Public Property Image As Image
    End Class
    Public Class TextFrameEventArgs
        Inherits EventArgs
    End Class
    Public Class TextContextMenuEventArgs
        Inherits EventArgs
        Public Property Cancel As Boolean
    End Class

    ''' <summary>A frame whose contents are placed in the document when it is added; loaded later, they go to its place there.</summary>
    Public Class TextFrame
        Friend ReadOnly Contenuto As New TextControl
        Friend Documento As TextControl
        ''' <summary>
        ''' The size argument is ignored in this stub, whereas TX Text Control gives the new frame
        ''' that size.
        ''' </summary>
        Public Sub New(s As Size)
        End Sub
        Public Property BorderWidth As Integer
        Public Property InternalMargins As Integer()
        Public ReadOnly Property Selection As Selection
            Get
                Return If(Documento, Contenuto).Selection
            End Get
        End Property
    End Class
    Public Class TextFrameCollection
        Private ReadOnly Owner As TextControl
        Friend Sub New(o As TextControl)
            Owner = o
        End Sub
        ''' <summary>
        ''' Location, page and mode are ignored in this stub: the frame's contents are saved and
        ''' loaded at the end of the document text, on a new line, unlike TX Text Control, which
        ''' places a frame above the text at the given location on the given page.
        ''' </summary>
        Public Function Add(f As TextFrame, location As Point, page As Integer, mode As TextFrameInsertionMode) As Boolean
            Dim b As Byte() = Nothing
            f.Contenuto.Save(b, BinaryStreamType.InternalUnicodeFormat)
            ' Frames follow one another in the text, each from a new line.
            Owner.Selection.Start = Owner.TextLength
            If Owner.TextLength > 0 AndAlso Not Owner.Text.EndsWith(vbLf) AndAlso Not Owner.Text.EndsWith(ChrW(12)) Then Owner.Selection.Text = vbLf
            Owner.Selection.Load(b, BinaryStreamType.InternalUnicodeFormat)
            f.Documento = Owner
            Return True
        End Function
    End Class

    Public Class Page
        Public Property Start As Integer
        Public Property Length As Integer
        Public Property Number As Integer
    End Class
    Public Class PageCollection
        Friend Lista As New List(Of Page)
        Public ReadOnly Property Count As Integer
            Get
                Return Lista.Count
            End Get
        End Property
        Public Function GetEnumerator() As PageEnumerator
            Return New PageEnumerator(Lista)
        End Function
        Public Class PageEnumerator
            Private ReadOnly L As List(Of Page)
            Private i As Integer = -1
            Friend Sub New(l As List(Of Page))
                Me.L = l
            End Sub
            Public ReadOnly Property Current As Page
                Get
                    If i < 0 OrElse i >= L.Count Then Return New Page
                    Return L(i)
                End Get
            End Property
            Public Function MoveNext() As Boolean
                i += 1
                Return i < L.Count
            End Function
        End Class
    End Class

    Public Class Line
        Public Property Start As Integer
        Public Property Length As Integer
        Public Property TextBounds As Rectangle
    End Class
    Public Class LineCollection
        Friend Lista As New List(Of Line)
        Public ReadOnly Property Count As Integer
            Get
                Return Lista.Count
            End Get
        End Property
        ''' <summary>1-based; 0 gives the first line.</summary>
        Default Public ReadOnly Property Item(i As Integer) As Line
            Get
                If Lista.Count = 0 Then Return New Line With {.Start = 1}
                Return Lista(Math.Max(0, Math.Min(i, Lista.Count) - 1))
            End Get
        End Property
    End Class

    Public Class InputPosition
        Private ReadOnly Owner As TextControl
        Friend Sub New(o As TextControl)
            Owner = o
        End Sub
        Public ReadOnly Property TextPosition As Integer
            Get
                Return Owner.SelectionStart
            End Get
        End Property
    End Class

    ''' <summary>Page size and margins, kept in millimetres and given in the owner's PageUnit.</summary>
    Public Class PageDimensions
        Private ReadOnly Owner As TextControl
        Friend Mm(3) As Double
        Friend Sub New(o As TextControl, ParamArray mm() As Double)
            Owner = o : Array.Copy(mm, Me.Mm, mm.Length)
        End Sub
        Private Function Fat() As Double
            Select Case Owner.PageUnit
                Case MeasuringUnit.Millimeter : Return 1
                Case MeasuringUnit.Centimeter : Return 10
                Case Else : Return 25.4
            End Select
        End Function
        Private Property V(i As Integer) As Double
            Get
                Return Mm(i) / Fat()
            End Get
            Set(value As Double)
                Mm(i) = value * Fat()
            End Set
        End Property
        Public Property Width As Double
            Get
                Return V(0)
            End Get
            Set(value As Double)
                V(0) = value
            End Set
        End Property
        Public Property Height As Double
            Get
                Return V(1)
            End Get
            Set(value As Double)
                V(1) = value
            End Set
        End Property
        ''' <summary>
        ''' Left reads and writes the same stored value as Width, and Top the same as Height, in
        ''' this stub; in TX Text Control page margins and page size are separate values.
        ''' </summary>
        Public Property Left As Double
            Get
                Return V(0)
            End Get
            Set(value As Double)
                V(0) = value
            End Set
        End Property
        Public Property Top As Double
            Get
                Return V(1)
            End Get
            Set(value As Double)
                V(1) = value
            End Set
        End Property
        Public Property Right As Double
            Get
                Return V(2)
            End Get
            Set(value As Double)
                V(2) = value
            End Set
        End Property
        Public Property Bottom As Double
            Get
                Return V(3)
            End Get
            Set(value As Double)
                V(3) = value
            End Set
        End Property
    End Class

    ' Tables: a grid of cells kept beside the text (rows x columns), as far as the editor menus use it.
    Public Class TableCell
        Public Property Row As Integer
        Public Property Start As Integer
        Public Property Width As Integer = 1440
        Public ReadOnly Property CellFormat As New TableCellFormat
    End Class
    Public Class TableCellFormat
        Public Property BackColor As Color = Color.White
    End Class
    Public Class TableColumn
        Public Property Position As Integer
        Public Property Width As Integer = 1440
    End Class
    Public Class TableRow
    End Class
    Public Class Table
        Friend NRighe, NColonne, Inizio As Integer
        Friend ReadOnly Celle As New List(Of TableCell)
        Friend ReadOnly Colonne As New List(Of TableColumn)
        Public Property ID As Integer
        Public ReadOnly Property Cells As TableCellCollection
        Public ReadOnly Property Rows As TableRowCollection
        Public ReadOnly Property Columns As TableColumnCollection
        Friend Sub New(r As Integer, c As Integer, inizio As Integer)
            Me.Inizio = inizio : NRighe = r : NColonne = c
            Cells = New TableCellCollection(Me) : Rows = New TableRowCollection(Me) : Columns = New TableColumnCollection(Me)
            Ricostruisci()
        End Sub
        Friend Sub Ricostruisci()
            Celle.Clear()
            Do While Colonne.Count < NColonne : Colonne.Add(New TableColumn) : Loop
            If Colonne.Count > NColonne Then Colonne.RemoveRange(NColonne, Colonne.Count - NColonne)
            For i = 0 To Colonne.Count - 1 : Colonne(i).Position = i + 1 : Next
            For i = 1 To NRighe
                For j = 1 To NColonne
                    Celle.Add(New TableCell With {.Row = i, .Start = Inizio + 1})
                Next
            Next
        End Sub
        ''' <summary>
        ''' CanMergeCells and CanSplitCells always give False, and MergeCells, SplitCells and Split
        ''' always return False and leave the table unchanged in this stub. In TX Text Control these
        ''' check or act on the selected cells or the current row.
        ''' </summary>
        Public ReadOnly Property CanMergeCells As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property CanSplitCells As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property CanSplit As Boolean
            Get
                Return NRighe > 1
            End Get
        End Property
        Public Function MergeCells() As Boolean
            Return False
        End Function
        Public Function SplitCells() As Boolean
            Return False
        End Function
        Public Function Split(p As TableAddPosition) As Boolean
            Return False
        End Function
    End Class
    Public Class TableCellCollection
        Private ReadOnly T As Table
        Friend Sub New(t As Table)
            Me.T = t
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return T.Celle.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(i As Integer) As TableCell
            Get
                Return T.Celle(i)
            End Get
        End Property
        ''' <summary>
        ''' Gives the table's first cell in this stub, not the cell at the input position as TX Text
        ''' Control does.
        ''' </summary>
        Public Function GetItem() As TableCell
            Return T.Celle.FirstOrDefault()
        End Function
        ''' <summary>
        ''' Always returns False in this stub and removes nothing.
        ''' </summary>
        Public Function Remove() As Boolean
            Return False
        End Function
        Public Function GetEnumerator() As IEnumerator
            Return T.Celle.GetEnumerator()
        End Function
    End Class
    Public Class TableRowCollection
        Private ReadOnly T As Table
        Friend Sub New(t As Table)
            Me.T = t
        End Sub
        ''' <summary>
        ''' The position is ignored in this stub. Ricostruisci recreates every cell, so cell back
        ''' colours and widths return to their defaults, unlike TX Text Control, which inserts rows
        ''' before or after the current one and keeps the existing cells.
        ''' </summary>
        Public Function Add(p As TableAddPosition, n As Integer) As Boolean
            T.NRighe += n : T.Ricostruisci() : Return True
        End Function
        ''' <summary>
        ''' Each call gives a new, unconnected row in this stub, for an index here and for GetItem
        ''' below, not a row of the table.
        ''' </summary>
        Default Public ReadOnly Property Item(i As Integer) As TableRow
            Get
                Return New TableRow
            End Get
        End Property
        Public Function GetItem() As TableRow
            Return New TableRow
        End Function
        Public Function Remove() As Boolean
            If T.NRighe <= 1 Then Return False
            T.NRighe -= 1 : T.Ricostruisci() : Return True
        End Function
    End Class
    Public Class TableColumnCollection
        Private ReadOnly T As Table
        Friend Sub New(t As Table)
            Me.T = t
        End Sub
        ''' <summary>
        ''' The position is ignored in this stub, and all cells are recreated with their default
        ''' format.
        ''' </summary>
        Public Function Add(p As TableAddPosition) As Boolean
            T.NColonne += 1 : T.Ricostruisci() : Return True
        End Function
        Public Function GetItem() As TableColumn
            Return T.Colonne.FirstOrDefault()
        End Function
        Public Function GetEnumerator() As IEnumerator
            Return T.Colonne.GetEnumerator()
        End Function
        Public Function Remove() As Boolean
            If T.NColonne <= 1 Then Return False
            T.NColonne -= 1 : T.Ricostruisci() : Return True
        End Function
    End Class
    Public Class TableCollection
        Implements IEnumerable
        Private ReadOnly Owner As TextControl
        Friend Lista As New List(Of Table)
        Friend Sub New(o As TextControl)
            Owner = o
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Lista.Count
            End Get
        End Property
        ''' <summary>Asks rows and columns (editor menu) and places the table at the input position.</summary>
        Public Function Add() As Boolean
            Return Add(2, 2, Lista.Count + 10)
        End Function
        Public Function Add(rows As Integer, columns As Integer, id As Integer) As Boolean
            Dim t As New Table(rows, columns, Owner.SelectionStart) With {.ID = id}
            Lista.Add(t)
            Dim riga = String.Join(vbTab, Enumerable.Repeat("", columns))
            Owner.SelectedText = String.Join(vbLf, Enumerable.Repeat(riga, rows)) & vbLf
            Return True
        End Function
        Default Public ReadOnly Property Item(i As Integer) As Table
            Get
                Return Lista(i)
            End Get
        End Property
        Public Function GetItem() As Table
            Dim p = Owner.SelectionStart
            Return Lista.LastOrDefault(Function(t) p >= t.Inizio AndAlso p <= t.Inizio + t.NRighe * t.NColonne + t.NRighe)
        End Function
        Public Function GetItem(id As Integer) As Table
            Return Lista.FirstOrDefault(Function(t) t.ID = id)
        End Function
        Public Function Remove(id As Integer) As Boolean
            Return Lista.RemoveAll(Function(t) t.ID = id) > 0
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Lista.GetEnumerator()
        End Function
    End Class

    ' The bars: plain panels; the colours are kept and the background shown.
    Public Class ButtonBarColors
        Public Property BackColor As Color
        Public Property ButtonBackColorBottom As Color
        Public Property ButtonBackColorMiddle As Color
        Public Property ButtonBackColorTop As Color
        Public Property GradientBackColor As Color
        Public Property BackColorBottom As Color
        Public Property BackColorMiddle As Color
        Public Property BackColorTop As Color
        Public Property SeparatorColorLight As Color
    End Class
    Public Class ButtonBar
        Inherits Panel
        ''' <summary>
        ''' The bar is an empty panel in this stub, with no formatting buttons. DisplayColors are
        ''' only stored.
        ''' </summary>
        Public ReadOnly Property DisplayColors As New ButtonBarColors
    End Class
    Public Class StatusBar
        Inherits Panel
        Public ReadOnly Property DisplayColors As New ButtonBarColors
    End Class
    Public Class RulerBar
        Inherits Panel
        Public Property Alignment As RulerBarAlignment
    End Class
End Namespace
