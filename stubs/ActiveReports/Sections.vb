' Stand-in for the commercial report engine (DataDynamics ActiveReports): the report sections.
' Each section holds its controls; the engine raises Format just before it lays the section out.

Namespace DataDynamics.ActiveReports

   Public MustInherit Class Section
      Public Property Name As String = ""
      Public Property Visible As Boolean = True
      ''' <summary>Kept for the report code; a text page has no colour.</summary>
      Public Property BackColor As System.Drawing.Color = System.Drawing.Color.Transparent
      Public ReadOnly Property Controls As New ControlCollection()
      Friend Owner As ActiveReport

      ''' <summary>Raised after the section's fields and summaries are bound, before it is laid out.</summary>
      Public Event Format As EventHandler

      ''' <summary>Records a bookmark (levels separated by "\") in the report's document.</summary>
      Public Sub AddBookmark(ByVal label As String)
         Owner.Document.Bookmarks.Add(label)
      End Sub

      Friend Sub RaiseFormat()
         RaiseEvent Format(Me, EventArgs.Empty)
      End Sub
   End Class

   Public Class ReportHeader
      Inherits Section
   End Class

   Public Class PageHeader
      Inherits Section
   End Class

   ''' <summary>Starts a group each time the value of DataField changes.</summary>
   Public Class GroupHeader
      Inherits Section
      Public Property DataField As String = ""
      ''' <summary>Each new group starts on a new page.</summary>
      Public Property NewPage As Boolean
      ''' <summary>The header is printed again at the top of each page its group continues on.</summary>
      Public Property RepeatOnPage As Boolean
   End Class

   Public Class Detail
      Inherits Section
   End Class

   ''' <summary>Closes the group of the matching header (footers pair with headers from the inside out).</summary>
   Public Class GroupFooter
      Inherits Section
   End Class

   Public Class PageFooter
      Inherits Section
   End Class

   Public Class ReportFooter
      Inherits Section
   End Class

   ''' <summary>The report's sections in layout order, by index or by name.</summary>
   Public Class SectionCollection
      Friend ReadOnly Items As New List(Of Section)

      Default Public ReadOnly Property Item(ByVal index As Integer) As Section
         Get
            Return Items(index)
         End Get
      End Property

      Default Public ReadOnly Property Item(ByVal name As String) As Section
         Get
            For Each s As Section In Items
               If String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase) Then Return s
            Next
            Throw New ArgumentException("No section named " & name)
         End Get
      End Property
   End Class

End Namespace
