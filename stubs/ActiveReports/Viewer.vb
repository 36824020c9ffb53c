' Stand-in for the commercial report engine (DataDynamics ActiveReports): the report viewer control.
' Shows the document's pages as read-only text, one block per page.
Imports System.Text

Namespace DataDynamics.ActiveReports.Viewer

   Public Class Viewer
      Inherits System.Windows.Forms.UserControl

      Private ReadOnly mText As New System.Windows.Forms.TextBox()
      Private mDocument As Document

      Public Sub New()
         mText.Multiline = True
         mText.ReadOnly = True
         mText.WordWrap = False
         mText.ScrollBars = System.Windows.Forms.ScrollBars.Both
         mText.Dock = System.Windows.Forms.DockStyle.Fill
         ' A full-width character is two columns wide in MS Gothic, as the pages are laid out.
         mText.Font = New System.Drawing.Font("MS Gothic", 9.0F)
         If mText.Font.Name <> "MS Gothic" Then mText.Font = New System.Drawing.Font(System.Drawing.FontFamily.GenericMonospace, 9.0F)
         Controls.Add(mText)
      End Sub

      ''' <summary>The document shown; setting it shows its pages.</summary>
      Public Property Document As Document
         Get
            Return mDocument
         End Get
         Set(ByVal value As Document)
            mDocument = value
            Dim sb As New StringBuilder()
            If value IsNot Nothing Then
               For p As Integer = 0 To value.Pages.Count - 1
                  sb.Append("==== " & (p + 1) & " / " & value.Pages.Count & " ====").Append(vbCrLf)
                  For Each line As String In value.Pages(p)
                     sb.Append(line).Append(vbCrLf)
                  Next
               Next
            End If
            mText.Text = sb.ToString()
            mText.Select(0, 0)
         End Set
      End Property
   End Class

End Namespace
