' Stand-in for TX Text Control's PDF export: a small PDF 1.4 writer (Helvetica, the document's text laid
' out in pages as the TextControl paginates it). Covers only what Zenrerex calls.
Imports System.IO
Imports System.Text

Namespace TXTextControl
    ''' <summary>
    ''' Writes only the control's text, as plain lines paged by the control's own estimate and all
    ''' set in Helvetica at the control's font size, so character formatting, images and tables
    ''' never reach the PDF, unlike TX Text Control's export.
    ''' </summary>
    Friend Module PdfSemplice
        Private Function Pt(mm As Double) As String
            Return (mm * 72 / 25.4).ToString("0.##", Globalization.CultureInfo.InvariantCulture)
        End Function
        Friend Function Crea(tc As TextControl) As Byte()
            Dim lat = Encoding.GetEncoding(1252)
            Dim pagine = tc.Impagina()
            Dim oggetti As New List(Of Byte())
            Dim corpo = tc.Font.SizeInPoints, interl = corpo * 1.2
            Dim nPag = pagine.Count, kids As New StringBuilder
            For i = 0 To nPag - 1 : kids.Append(4 + i * 2).Append(" 0 R ") : Next
            oggetti.Add(lat.GetBytes("<< /Type /Catalog /Pages 2 0 R >>"))
            oggetti.Add(lat.GetBytes("<< /Type /Pages /Kids [" & kids.ToString() & "] /Count " & nPag & " >>"))
            oggetti.Add(lat.GetBytes("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>"))
            For i = 0 To nPag - 1
                Dim s As New StringBuilder("BT /F1 " & corpo.ToString(Globalization.CultureInfo.InvariantCulture) & " Tf ")
                s.Append(Pt(tc.PageMargins.Mm(0))).Append(" ").Append(Pt(tc.AltezzaMm - tc.PageMargins.Mm(1))).Append(" Td ")
                s.Append(interl.ToString("0.##", Globalization.CultureInfo.InvariantCulture)).Append(" TL ")
                For Each r In pagine(i).Item3
                    s.Append("T* (").Append(r.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)").Replace(vbTab, "    ")).Append(") Tj ")
                Next
                s.Append("ET")
                Dim flusso = lat.GetBytes(s.ToString())
                oggetti.Add(lat.GetBytes("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & Pt(tc.LarghezzaMm) & " " & Pt(tc.AltezzaMm) &
                                         "] /Resources << /Font << /F1 3 0 R >> >> /Contents " & (5 + i * 2) & " 0 R >>"))
                oggetti.Add(lat.GetBytes("<< /Length " & flusso.Length & " >>" & vbLf & "stream" & vbLf).Concat(flusso).Concat(lat.GetBytes(vbLf & "endstream")).ToArray())
            Next
            Using ms As New MemoryStream
                Dim scrivi = Sub(t As String)
                                 Dim b = lat.GetBytes(t) : ms.Write(b, 0, b.Length)
                             End Sub
                scrivi("%PDF-1.4" & vbLf)
                Dim pos As New List(Of Long)
                For i = 0 To oggetti.Count - 1
                    pos.Add(ms.Position)
                    scrivi((i + 1) & " 0 obj" & vbLf) : ms.Write(oggetti(i), 0, oggetti(i).Length) : scrivi(vbLf & "endobj" & vbLf)
                Next
                Dim xref = ms.Position
                scrivi("xref" & vbLf & "0 " & (oggetti.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each p In pos : scrivi(p.ToString("0000000000") & " 00000 n " & vbLf) : Next
                scrivi("trailer" & vbLf & "<< /Size " & (oggetti.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
                Return ms.ToArray()
            End Using
        End Function
    End Module
End Namespace
