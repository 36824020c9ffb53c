' Stand-in for the commercial report engine (DataDynamics ActiveReports): PDF export.
' Writes each page's text lines as one PDF page (A4 landscape) in the non-embedded Japanese font
' HeiseiMin-W3 (Type0, UniJIS-UCS2-H, Adobe-Japan1), text as UTF-16BE hex strings, with a
' ToUnicode map so that text extraction gives the same characters back.
Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace DataDynamics.ActiveReports.Export.Pdf

   Public Class PdfExport

      ''' <summary>
      ''' Every page here is a fixed 842 by 595 point sheet with a 28 point margin, whereas
      ''' ActiveReports sizes each exported page from the report's own page settings.
      ''' </summary>
      Private Const PageWidth As Single = 842
      Private Const PageHeight As Single = 595
      Private Const Margin As Single = 28

      ''' <summary>Writes the document's pages to filePath as a PDF file.</summary>
      Public Sub Export(ByVal document As Document, ByVal filePath As String)
         Dim pages As New List(Of List(Of String))(document.Pages)
         If pages.Count = 0 Then pages.Add(New List(Of String)())

         ' One font size and line spacing for the whole document, so that the widest line and the
         ' longest page fit. Half-width characters are 0.5 em wide, the others 1 em.
         Dim maxCols As Integer = 1
         Dim maxLines As Integer = 1
         For Each page As List(Of String) In pages
            maxLines = Math.Max(maxLines, page.Count)
            For Each line As String In page
               maxCols = Math.Max(maxCols, ActiveReport.DisplayWidth(line))
            Next
         Next
         ' Here one font size and line spacing are chosen for the whole file, shrinking below 9
         ' points so the widest line fits. ActiveReports instead draws each control at its own
         ' position and in its own font.
         Dim size As Single = Math.Min(9.0F, (PageWidth - 2 * Margin) / (maxCols * 0.5F))
         Dim leading As Single = Math.Min(size * 1.2F, (PageHeight - 2 * Margin) / maxLines)

         Dim objects As New List(Of String)()
         Dim firstPage As Integer = 7
         Dim kids As New StringBuilder()
         For p As Integer = 0 To pages.Count - 1
            kids.Append(firstPage + 2 * p).Append(" 0 R ")
         Next
         objects.Add("<< /Type /Catalog /Pages 2 0 R >>")
         objects.Add("<< /Type /Pages /Kids [" & kids.ToString() & "] /Count " & pages.Count & " >>")
         objects.Add("<< /Type /Font /Subtype /Type0 /BaseFont /HeiseiMin-W3-UniJIS-UCS2-H /Encoding /UniJIS-UCS2-H" &
                     " /DescendantFonts [4 0 R] /ToUnicode 6 0 R >>")
         objects.Add("<< /Type /Font /Subtype /CIDFontType0 /BaseFont /HeiseiMin-W3" &
                     " /CIDSystemInfo << /Registry (Adobe) /Ordering (Japan1) /Supplement 2 >>" &
                     " /FontDescriptor 5 0 R /DW 1000 /W [1 95 500 231 632 500] >>")
         objects.Add("<< /Type /FontDescriptor /FontName /HeiseiMin-W3 /Flags 6 /FontBBox [-123 -257 1001 910]" &
                     " /ItalicAngle 0 /Ascent 723 /Descent -241 /CapHeight 709 /StemV 69 >>")
         objects.Add(StreamObject(ToUnicodeMap()))
         For p As Integer = 0 To pages.Count - 1
            objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & Num(PageWidth) & " " & Num(PageHeight) & "]" &
                        " /Resources << /Font << /F1 3 0 R >> >> /Contents " & (firstPage + 2 * p + 1) & " 0 R >>")
            objects.Add(StreamObject(PageContent(pages(p), size, leading)))
         Next

         ' Everything after the binary comment is ASCII, so a character is a byte for the offsets.
         Using ms As New MemoryStream()
            Dim head As Byte() = {&H25, &H50, &H44, &H46, &H2D, &H31, &H2E, &H34, &HA, &H25, &HE2, &HE3, &HCF, &HD3, &HA}
            ms.Write(head, 0, head.Length)
            Dim offsets As New List(Of Long)()
            For n As Integer = 0 To objects.Count - 1
               offsets.Add(ms.Position)
               WriteAscii(ms, (n + 1) & " 0 obj" & vbLf & objects(n) & vbLf & "endobj" & vbLf)
            Next
            Dim xref As Long = ms.Position
            Dim sb As New StringBuilder()
            sb.Append("xref" & vbLf & "0 " & (objects.Count + 1) & vbLf)
            sb.Append("0000000000 65535 f" & vbCr & vbLf)
            For Each off As Long In offsets
               sb.Append(off.ToString("D10", CultureInfo.InvariantCulture) & " 00000 n" & vbCr & vbLf)
            Next
            sb.Append("trailer" & vbLf & "<< /Size " & (objects.Count + 1) & " /Root 1 0 R >>" & vbLf)
            sb.Append("startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
            WriteAscii(ms, sb.ToString())
            File.WriteAllBytes(filePath, ms.ToArray())
         End Using
      End Sub

      Private Shared Function PageContent(ByVal lines As List(Of String), ByVal size As Single, ByVal leading As Single) As String
         Dim sb As New StringBuilder()
         sb.Append("BT" & vbLf & "/F1 " & Num(size) & " Tf" & vbLf)
         For i As Integer = 0 To lines.Count - 1
            If lines(i).Trim() = "" Then Continue For
            Dim y As Single = PageHeight - Margin - size - i * leading
            sb.Append("1 0 0 1 " & Num(Margin) & " " & Num(y) & " Tm <")
            For Each ch As Char In lines(i)
               sb.Append((AscW(ch) And &HFFFF).ToString("X4"))
            Next
            sb.Append("> Tj" & vbLf)
         Next
         sb.Append("ET")
         Return sb.ToString()
      End Function

      ''' <summary>Maps each 2-byte code to the same UTF-16 unit (surrogate codes left out).</summary>
      Private Shared Function ToUnicodeMap() As String
         Dim ranges As New List(Of String)()
         For hi As Integer = 0 To 255
            If hi >= &HD8 AndAlso hi <= &HDF Then Continue For
            ranges.Add("<" & hi.ToString("X2") & "00> <" & hi.ToString("X2") & "FF> <" & hi.ToString("X2") & "00>")
         Next
         Dim sb As New StringBuilder()
         sb.Append("/CIDInit /ProcSet findresource begin" & vbLf & "12 dict begin" & vbLf & "begincmap" & vbLf)
         sb.Append("/CIDSystemInfo << /Registry (Adobe) /Ordering (UCS) /Supplement 0 >> def" & vbLf)
         sb.Append("/CMapName /Adobe-Identity-UCS def" & vbLf & "/CMapType 2 def" & vbLf)
         sb.Append("1 begincodespacerange" & vbLf & "<0000> <FFFF>" & vbLf & "endcodespacerange" & vbLf)
         For start As Integer = 0 To ranges.Count - 1 Step 100
            Dim count As Integer = Math.Min(100, ranges.Count - start)
            sb.Append(count & " beginbfrange" & vbLf)
            For r As Integer = start To start + count - 1
               sb.Append(ranges(r) & vbLf)
            Next
            sb.Append("endbfrange" & vbLf)
         Next
         sb.Append("endcmap" & vbLf & "CMapName currentdict /CMap defineresource pop" & vbLf & "end" & vbLf & "end")
         Return sb.ToString()
      End Function

      Private Shared Function StreamObject(ByVal content As String) As String
         Return "<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf & content & vbLf & "endstream"
      End Function

      Private Shared Function Num(ByVal value As Single) As String
         Return value.ToString("0.##", CultureInfo.InvariantCulture)
      End Function

      Private Shared Sub WriteAscii(ByVal ms As MemoryStream, ByVal text As String)
         Dim bytes As Byte() = Encoding.ASCII.GetBytes(text)
         ms.Write(bytes, 0, bytes.Length)
      End Sub

   End Class

End Namespace
