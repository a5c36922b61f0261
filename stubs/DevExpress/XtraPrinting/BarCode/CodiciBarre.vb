' Stand-in for DevExpress (can't be had here): the barcode symbologies and generators of XtraPrinting,
' only what Zenrerex calls. Codes are drawn by ZXing.Net where it has the format; otherwise the text is drawn.
Imports ZXing

Namespace DevExpress.XtraPrinting.BarCode.Native
    Public Enum BarCodeSymbology
        Codabar = 0
        Industrial2of5 = 1
        Interleaved2of5 = 2
        Code39 = 3
        Code39Extended = 4
        Code93 = 5
        Code93Extended = 6
        Code128 = 7
        Code11 = 8
        CodeMSI = 9
        PostNet = 10
        EAN13 = 11
        UPCA = 12
        EAN8 = 13
        EAN128 = 14
        UPCSupplemental2 = 15
        UPCSupplemental5 = 16
        UPCE0 = 17
        UPCE1 = 18
        Matrix2of5 = 19
        PDF417 = 20
        DataMatrix = 21
        DataMatrixGS1 = 22
        QRCode = 23
        IntelligentMail = 24
        IntelligentMailPackage = 25
        DataBar = 26
        ITF14 = 27
    End Enum
End Namespace

Namespace DevExpress.XtraPrinting.BarCode
    Public Enum CodabarStartStopPair
        None = 0
        AT = 1
        BN = 2
        Cstar = 3
        DE = 4
    End Enum
    Public Enum Code128Charset
        CharsetA = 0
        CharsetB = 1
        CharsetC = 2
        CharsetAuto = 3
    End Enum
    Public Enum MSICheckSum
        None = 0
        Modulo10 = 1
        DoubleModulo10 = 2
    End Enum
    Public Enum QRCodeCompactionMode
        Numeric = 0
        AlphaNumeric = 1
        [Byte] = 2
    End Enum
    Public Enum QRCodeErrorCorrectionLevel
        L = 0
        M = 1
        Q = 2
        H = 3
    End Enum
    Public Enum QRCodeVersion
        AutoVersion = 0
        Version1 = 1
        Version2 = 2
        Version3 = 3
        Version4 = 4
        Version5 = 5
        Version6 = 6
        Version7 = 7
        Version8 = 8
        Version9 = 9
        Version10 = 10
    End Enum

    ''' <summary>Base of the generators: draws its code (ZXing) or, without a ZXing format, the text.</summary>
    Public MustInherit Class BarCodeGeneratorBase
        Protected MustOverride ReadOnly Property Formato As BarcodeFormat?

        ''' <summary>Draws text as this symbology into rect (the caption under it when mostraTesto).</summary>
        Public Overridable Sub Disegna(g As Graphics, rect As RectangleF, testo As String, mostraTesto As Boolean, font As Font, colore As Color)
            If rect.Width < 1 OrElse rect.Height < 1 OrElse String.IsNullOrEmpty(testo) Then Return
            Dim h As Single = If(mostraTesto, g.MeasureString(testo, font).Height, 0)
            Dim img As Bitmap = Nothing
            If Formato.HasValue Then
                Try
                    Dim w As New BarcodeWriter With {.Format = Formato.Value}
                    w.Options = New Common.EncodingOptions With {.Width = CInt(Math.Max(rect.Width, 20)), .Height = CInt(Math.Max(rect.Height - h, 10)), .Margin = 0, .PureBarcode = True}
                    img = w.Write(testo)
                Catch ex As Exception
                    img = Nothing
                End Try
            End If
            If img Is Nothing Then mostraTesto = True : h = rect.Height
            If img IsNot Nothing Then
                g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                g.DrawImage(img, New RectangleF(rect.X, rect.Y, rect.Width, rect.Height - h))
            End If
            If mostraTesto Then
                Using b As New SolidBrush(If(colore.IsEmpty, Color.Black, colore)), sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                    g.DrawString(testo, font, b, New RectangleF(rect.X, rect.Bottom - h, rect.Width, h), sf)
                End Using
            End If
        End Sub

        ''' <summary>The code as a bitmap of the given size (white background).</summary>
        Public Function CreaImmagine(testo As String, larghezza As Integer, altezza As Integer, mostraTesto As Boolean) As Bitmap
            Dim bmp As New Bitmap(Math.Max(larghezza, 1), Math.Max(altezza, 1))
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                Disegna(g, New RectangleF(0, 0, bmp.Width, bmp.Height), testo, mostraTesto, Control.DefaultFont, Color.Black)
            End Using
            Return bmp
        End Function
    End Class

    Public Class CodabarGenerator
        Inherits BarCodeGeneratorBase
        ''' <summary>
        ''' Like the options of the other generators here, StartStopPair and WideNarrowRatio are
        ''' never read by Disegna, which gives ZXing only format, size, zero margin and pure-barcode
        ''' mode; DevExpress applies them.
        ''' </summary>
        Public Property StartStopPair As CodabarStartStopPair = CodabarStartStopPair.AT
        Public Property WideNarrowRatio As Single = 2
        Protected Overrides ReadOnly Property Formato As BarcodeFormat?
            Get
                Return BarcodeFormat.CODABAR
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Draws only the text, while DevExpress draws Code 11 bars.
    ''' </summary>
    Public Class Code11Generator
        Inherits BarCodeGeneratorBase
        Protected Overrides ReadOnly Property Formato As BarcodeFormat?
            Get
                Return Nothing
            End Get
        End Property
    End Class
    Public Class Code128Generator
        Inherits BarCodeGeneratorBase
        Public Property CharacterSet As Code128Charset = Code128Charset.CharsetAuto
        Protected Overrides ReadOnly Property Formato As BarcodeFormat?
            Get
                Return BarcodeFormat.CODE_128
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Encoded as plain Code 128: FNC1Substitute and HumanReadableText are ignored and no GS1 FNC1
    ''' is written, unlike DevExpress.
    ''' </summary>
    Public Class EAN128Generator
        Inherits Code128Generator
        Public Property FNC1Substitute As String = "#"
        Public Property HumanReadableText As Boolean = True
    End Class
    Public Class Code39Generator
        Inherits BarCodeGeneratorBase
        Public Property CalcCheckSum As Boolean
        Public Property WideNarrowRatio As Single = 3
        Protected Overrides ReadOnly Property Formato As BarcodeFormat?
            Get
                Return BarcodeFormat.CODE_39
            End Get
        End Property
    End Class
    Public Class Code39ExtendedGenerator
        Inherits Code39Generator
    End Class
    Public Class Code93Generator
        Inherits BarCodeGeneratorBase
        Public Property CalcCheckSum As Boolean
        Protected Overrides ReadOnly Property Formato As BarcodeFormat?
            Get
                Return BarcodeFormat.CODE_93
            End Get
        End Property
    End Class
    Public Class Code93ExtendedGenerator
        Inherits Code93Generator
    End Class
    Public Class CodeMSIGenerator
        Inherits BarCodeGeneratorBase
        Public Property MSICheckSum As MSICheckSum = MSICheckSum.Modulo10
        Protected Overrides ReadOnly Property Formato As BarcodeFormat?
            Get
                Return BarcodeFormat.MSI
            End Get
        End Property
    End Class
    Public Class DataMatrixGenerator
        Inherits BarCodeGeneratorBase
        Protected Overrides ReadOnly Property Formato As BarcodeFormat?
            Get
                Return BarcodeFormat.DATA_MATRIX
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Encoded as plain Data Matrix, without the GS1 FNC1 that DevExpress writes.
    ''' </summary>
    Public Class DataMatrixGS1Generator
        Inherits DataMatrixGenerator
    End Class
    Public Class EAN13Generator
        Inherits BarCodeGeneratorBase
        Protected Overrides ReadOnly Property Formato As BarcodeFormat?
            Get
                Return BarcodeFormat.EAN_13
            End Get
        End Property
    End Class
    Public Class EAN8Generator
        Inherits BarCodeGeneratorBase
        Protected Overrides ReadOnly Property Formato As BarcodeFormat?
            Get
                Return BarcodeFormat.EAN_8
            End Get
        End Property
    End Class
    Public Class Interleaved2of5Generator
        Inherits BarCodeGeneratorBase
        Protected Overrides ReadOnly Property Formato As BarcodeFormat?
            Get
                Return BarcodeFormat.ITF
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Drawn exactly as Interleaved 2 of 5, whereas DevExpress has its own ITF-14 symbology.
    ''' </summary>
    Public Class ITF14Generator
        Inherits Interleaved2of5Generator
    End Class
    Public Class PDF417Generator
        Inherits BarCodeGeneratorBase
        Protected Overrides ReadOnly Property Formato As BarcodeFormat?
            Get
                Return BarcodeFormat.PDF_417
            End Get
        End Property
    End Class
    Public Class QRCodeGenerator
        Inherits BarCodeGeneratorBase
        ''' <summary>
        ''' CompactionMode, ErrorCorrectionLevel and Version are not passed to ZXing, which uses its
        ''' own defaults; DevExpress encodes with them.
        ''' </summary>
        Public Property CompactionMode As QRCodeCompactionMode = QRCodeCompactionMode.AlphaNumeric
        Public Property ErrorCorrectionLevel As QRCodeErrorCorrectionLevel = QRCodeErrorCorrectionLevel.L
        Public Property Version As QRCodeVersion = QRCodeVersion.AutoVersion
        Protected Overrides ReadOnly Property Formato As BarcodeFormat?
            Get
                Return BarcodeFormat.QR_CODE
            End Get
        End Property
    End Class
    Public Class UPCAGenerator
        Inherits BarCodeGeneratorBase
        Protected Overrides ReadOnly Property Formato As BarcodeFormat?
            Get
                Return BarcodeFormat.UPC_A
            End Get
        End Property
    End Class
    Public Class UPCE0Generator
        Inherits BarCodeGeneratorBase
        Protected Overrides ReadOnly Property Formato As BarcodeFormat?
            Get
                Return BarcodeFormat.UPC_E
            End Get
        End Property
    End Class
    Public Class UPCE1Generator
        Inherits UPCE0Generator
    End Class

    ''' <summary>Symbologies ZXing does not write: the text is drawn.</summary>
    Public Class SoloTestoGenerator
        Inherits BarCodeGeneratorBase
        Protected Overrides ReadOnly Property Formato As BarcodeFormat?
            Get
                Return Nothing
            End Get
        End Property
    End Class
    Public Class DataBarGenerator
        Inherits SoloTestoGenerator
    End Class
    Public Class Industrial2of5Generator
        Inherits SoloTestoGenerator
    End Class
    Public Class IntelligentMailGenerator
        Inherits SoloTestoGenerator
    End Class
    Public Class IntelligentMailPackageGenerator
        Inherits SoloTestoGenerator
    End Class
    Public Class Matrix2of5Generator
        Inherits SoloTestoGenerator
    End Class
    Public Class PostNetGenerator
        Inherits SoloTestoGenerator
    End Class
    Public Class UPCSupplemental2Generator
        Inherits SoloTestoGenerator
    End Class
    Public Class UPCSupplemental5Generator
        Inherits SoloTestoGenerator
    End Class
End Namespace
