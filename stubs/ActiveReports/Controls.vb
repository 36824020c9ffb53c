' Stand-in for the commercial report engine (DataDynamics ActiveReports): the report controls.
' Positions and sizes are in inches, as in the layout file; text is what a page prints.

Namespace DataDynamics.ActiveReports

   ''' <summary>How a summary text box adds up its field.</summary>
   Public Enum SummaryType
      None = 0
      ''' <summary>Sum over the whole report.</summary>
      GrandTotal = 1
      ''' <summary>Sum over one group (SummaryGroup, or the group of the footer holding the box).</summary>
      SubTotal = 2
      ''' <summary>Page number or page count, see SummaryRunning.</summary>
      PageCount = 3
   End Enum

   ''' <summary>
   ''' For a sum: All never restarts it. For PageCount: None prints the number of pages (of
   ''' SummaryGroup's group, or of the report), Group the page number inside that group, All the
   ''' page number in the report.
   ''' </summary>
   Public Enum SummaryRunning
      None = 0
      Group = 1
      All = 2
   End Enum

   ''' <summary>Base of the report controls.</summary>
   Public MustInherit Class ARControl
      Public Property Name As String = ""
      Public Property Left As Single
      Public Property Top As Single
      Public Property Width As Single
      Public Property Visible As Boolean = True
      ''' <summary>Left, Right or Center inside the control's width; set from the layout.</summary>
      Friend Alignment As String = "Left"
      Friend Section As Section
   End Class

   Public Class Label
      Inherits ARControl
      Public Property Text As String = ""
      ''' <summary>Field whose value the label shows, bound before its section formats.</summary>
      Public Property DataField As String = ""
   End Class

   Public Class TextBox
      Inherits ARControl
      Public Property Text As String = ""
      ''' <summary>Field whose value the box shows (or sums), bound before its section formats.</summary>
      Public Property DataField As String = ""
      ''' <summary>Format string applied to a numeric value (VB Format).</summary>
      Public Property OutputFormat As String = ""
      Public Property SummaryType As SummaryType = SummaryType.None
      Public Property SummaryRunning As SummaryRunning = SummaryRunning.None
      ''' <summary>Name of the group header whose group the summary covers.</summary>
      Public Property SummaryGroup As String = ""
   End Class

   ''' <summary>A horizontal rule; prints as dashes over its width (a zero width prints nothing).</summary>
   Public Class Line
      Inherits ARControl
   End Class

   ''' <summary>A section's controls, in layout order, by index or by name.</summary>
   Public Class ControlCollection
      Friend ReadOnly Items As New List(Of ARControl)

      Default Public ReadOnly Property Item(ByVal index As Integer) As ARControl
         Get
            Return Items(index)
         End Get
      End Property

      Default Public ReadOnly Property Item(ByVal name As String) As ARControl
         Get
            For Each c As ARControl In Items
               If String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase) Then Return c
            Next
            Throw New ArgumentException("No control named " & name)
         End Get
      End Property
   End Class

End Namespace
