' Stand-in for the commercial report engine (DataDynamics ActiveReports): the finished document.
' A page is a list of text lines. There is no printer here, so Print writes the pages to a text file.
Imports System.IO
Imports System.Text

Namespace DataDynamics.ActiveReports

   Public Class Document
      ''' <summary>The pages in order; each page is its lines of text.</summary>
      Public ReadOnly Property Pages As New List(Of List(Of String))()
      ''' <summary>Bookmarks added by sections while the report ran.</summary>
      Friend ReadOnly Bookmarks As New List(Of String)()

      ''' <summary>
      ''' "Prints" to the text file &lt;printer name&gt;.txt (or default.txt when the name is empty) in
      ''' the temp folder, pages separated by a form feed, and returns that file's path.
      ''' </summary>
      Public Function Print(ByVal printerName As String) As String
         Dim name As String = If(String.IsNullOrEmpty(printerName), "default", printerName)
         For Each ch As Char In Path.GetInvalidFileNameChars()
            name = name.Replace(ch, "_"c)
         Next
         ' Network printer names such as \\server\printer also hold characters Linux allows.
         For Each ch As Char In "\:*?""<>|"
            name = name.Replace(ch, "_"c)
         Next
         Dim file As String = Path.Combine(Path.GetTempPath(), name & ".txt")
         Dim sb As New StringBuilder()
         For p As Integer = 0 To Pages.Count - 1
            If p > 0 Then sb.Append(ChrW(12))
            For Each line As String In Pages(p)
               sb.Append(line).Append(vbCrLf)
            Next
         Next
         System.IO.File.WriteAllText(file, sb.ToString(), New UTF8Encoding(True))
         Return file
      End Function
   End Class

End Namespace
