' Stand-in for the commercial report engine (DataDynamics ActiveReports): the report base class.
' LoadLayout reads the sections and controls from the layout XML (an .rpx embedded in the report's
' assembly). Run pulls rows through FetchData, starts and closes groups on the GroupHeaders'
' DataField values, binds fields and sums, raises each section's Format event and lays the
' section out as lines of text on the pages of Document.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Xml

Namespace DataDynamics.ActiveReports

   Public Class ActiveReport

      ''' <summary>Passed to FetchData: the handler sets EOF to False when it supplied a row.</summary>
      Public Class FetchEventArgs
         Inherits EventArgs
         Public Property EOF As Boolean = True
      End Class

      ''' <summary>Raised once at the start of Run, before the first FetchData.</summary>
      Public Event DataInitialize As EventHandler
      ''' <summary>Raised for each row until the handler leaves EOF True.</summary>
      Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

      Public ReadOnly Property Sections As New SectionCollection()
      Public ReadOnly Property Fields As New FieldCollection()

      ''' <summary>The pages made by the last Run.</summary>
      Public ReadOnly Property Document As Document
         Get
            Return mDocument
         End Get
      End Property

      ''' <summary>Text lines on one page, page footer included.</summary>
      Private Const LinesPerPage As Integer = 48
      ''' <summary>Text columns per inch of layout; a full-width character takes two columns.</summary>
      Private Const CharsPerInch As Single = 16

      Private mDocument As New Document()
      Private mHeaders As List(Of GroupHeader)
      Private mFooters As List(Of GroupFooter)
      Private mOpen() As Boolean
      Private mInstance() As Integer
      Private mStart() As Integer
      Private mSums As Dictionary(Of TextBox, Decimal)
      Private mPage As List(Of String)
      Private mPageHasBody As Boolean
      Private mFooterLines As Integer
      Private mGroupPages As Dictionary(Of String, HashSet(Of Integer))
      Private mTotalKeys As List(Of String)

      ''' <summary>Reads the layout XML from the manifest resource of type's assembly.</summary>
      Public Sub LoadLayout(ByVal type As Type, ByVal resourceName As String)
         Using stream As Stream = type.Assembly.GetManifestResourceStream(resourceName)
            If stream Is Nothing Then
               Throw New ArgumentException("Layout resource not found: " & resourceName)
            End If
            Dim xml As New XmlDocument()
            xml.Load(stream)
            Sections.Items.Clear()
            For Each xs As XmlElement In xml.DocumentElement.SelectNodes("Section")
               Dim sec As Section = NewSection(xs)
               sec.Name = Attr(xs, "Name", "")
               sec.Visible = Boolean.Parse(Attr(xs, "Visible", "True"))
               sec.Owner = Me
               For Each xc As XmlElement In xs.SelectNodes("*")
                  Dim c As ARControl = NewControl(xc)
                  c.Section = sec
                  sec.Controls.Items.Add(c)
               Next
               Sections.Items.Add(sec)
            Next
         End Using
      End Sub

      Private Shared Function NewSection(ByVal xs As XmlElement) As Section
         Select Case Attr(xs, "Type", "")
            Case "ReportHeader"
               Return New ReportHeader()
            Case "PageHeader"
               Return New PageHeader()
            Case "GroupHeader"
               Dim gh As New GroupHeader()
               gh.DataField = Attr(xs, "DataField", "")
               gh.NewPage = Boolean.Parse(Attr(xs, "NewPage", "False"))
               gh.RepeatOnPage = Boolean.Parse(Attr(xs, "RepeatOnPage", "False"))
               Return gh
            Case "Detail"
               Return New Detail()
            Case "GroupFooter"
               Return New GroupFooter()
            Case "PageFooter"
               Return New PageFooter()
            Case "ReportFooter"
               Return New ReportFooter()
         End Select
         Throw New FormatException("Unknown section type: " & Attr(xs, "Type", ""))
      End Function

      Private Shared Function NewControl(ByVal xc As XmlElement) As ARControl
         Dim c As ARControl
         Select Case xc.Name
            Case "Label"
               Dim lb As New Label()
               lb.Text = Attr(xc, "Text", "")
               lb.DataField = Attr(xc, "DataField", "")
               c = lb
            Case "TextBox"
               Dim tb As New TextBox()
               tb.Text = Attr(xc, "Text", "")
               tb.DataField = Attr(xc, "DataField", "")
               tb.OutputFormat = Attr(xc, "OutputFormat", "")
               tb.SummaryType = CType([Enum].Parse(GetType(SummaryType), Attr(xc, "SummaryType", "None")), SummaryType)
               tb.SummaryRunning = CType([Enum].Parse(GetType(SummaryRunning), Attr(xc, "SummaryRunning", "None")), SummaryRunning)
               tb.SummaryGroup = Attr(xc, "SummaryGroup", "")
               c = tb
            Case "Line"
               c = New Line()
            Case Else
               Throw New FormatException("Unknown control element: " & xc.Name)
         End Select
         ' Only Name, Left, Top, Width, Visible and Alignment are read for a control. Font, height
         ' and style attributes in the layout are ignored, whereas ActiveReports draws controls
         ' with them.
         c.Name = Attr(xc, "Name", "")
         c.Left = Single.Parse(Attr(xc, "Left", "0"), CultureInfo.InvariantCulture)
         c.Top = Single.Parse(Attr(xc, "Top", "0"), CultureInfo.InvariantCulture)
         c.Width = Single.Parse(Attr(xc, "Width", "0"), CultureInfo.InvariantCulture)
         c.Visible = Boolean.Parse(Attr(xc, "Visible", "True"))
         c.Alignment = Attr(xc, "Alignment", "Left")
         Return c
      End Function

      Private Shared Function Attr(ByVal x As XmlElement, ByVal name As String, ByVal fallback As String) As String
         If x.HasAttribute(name) Then Return x.GetAttribute(name)
         Return fallback
      End Function

      ''' <summary>Runs the report into a new Document.</summary>
      Public Sub Run()
         mDocument = New Document()
         mHeaders = New List(Of GroupHeader)()
         mFooters = New List(Of GroupFooter)()
         For Each s As Section In Sections.Items
            If TypeOf s Is GroupHeader Then mHeaders.Add(CType(s, GroupHeader))
            If TypeOf s Is GroupFooter Then mFooters.Add(CType(s, GroupFooter))
         Next
         ' The footers follow the detail in the reverse order of their headers.
         mFooters.Reverse()
         ReDim mOpen(mHeaders.Count - 1)
         ReDim mInstance(mHeaders.Count - 1)
         ReDim mStart(mHeaders.Count - 1)
         mGroupPages = New Dictionary(Of String, HashSet(Of Integer))()
         mTotalKeys = New List(Of String)()

         RaiseEvent DataInitialize(Me, EventArgs.Empty)

         mSums = New Dictionary(Of TextBox, Decimal)()
         For Each s As Section In Sections.Items
            For Each c As ARControl In s.Controls.Items
               Dim tb As TextBox = TryCast(c, TextBox)
               If tb IsNot Nothing AndAlso (tb.SummaryType = SummaryType.SubTotal OrElse tb.SummaryType = SummaryType.GrandTotal) Then
                  mSums(tb) = 0D
               End If
            Next
         Next
         Dim pf As Section = FirstOf(GetType(PageFooter))
         mFooterLines = 0
         If pf IsNot Nothing AndAlso pf.Visible Then mFooterLines = Render(pf).Count

         ' The report header comes first on page 1, above the page header.
         Dim rh As Section = FirstOf(GetType(ReportHeader))
         Dim rhLines As New List(Of String)()
         If rh IsNot Nothing Then
            Bind(rh, Fields.Snapshot())
            rh.RaiseFormat()
            If rh.Visible Then rhLines = Render(rh)
         End If
         StartPage(0, rhLines)

         Dim first As Boolean = True
         Dim prev As Dictionary(Of String, Object)
         Do
            prev = Fields.Snapshot()
            Dim e As New FetchEventArgs()
            RaiseEvent FetchData(Me, e)
            If e.EOF Then Exit Do
            Dim cur As Dictionary(Of String, Object) = Fields.Snapshot()
            Dim brk As Integer = 0
            If Not first Then
               brk = FirstBreak(prev, cur)
               ' Footers of the closed groups show the previous row's values.
               CloseGroups(brk, prev)
            End If
            OpenGroups(brk, cur)
            first = False
            For Each tb As TextBox In New List(Of TextBox)(mSums.Keys)
               mSums(tb) += ToNumber(Lookup(cur, tb.DataField))
            Next
            FormatAndPlace(FirstOf(GetType(Detail)), cur, -1)
         Loop
         If Not first Then CloseGroups(0, prev)
         FormatAndPlace(FirstOf(GetType(ReportFooter)), prev, -1)
         EndPage()
         FillPageTotals()
      End Sub

      Private Function FirstOf(ByVal sectionType As Type) As Section
         For Each s As Section In Sections.Items
            If s.GetType() Is sectionType Then Return s
         Next
         Return Nothing
      End Function

      ''' <summary>Index of the outermost group whose DataField value changed; the group count if none.</summary>
      Private Function FirstBreak(ByVal prev As Dictionary(Of String, Object), ByVal cur As Dictionary(Of String, Object)) As Integer
         For g As Integer = 0 To mHeaders.Count - 1
            Dim df As String = mHeaders(g).DataField
            If df <> "" AndAlso FormatValue(Lookup(prev, df), "") <> FormatValue(Lookup(cur, df), "") Then Return g
         Next
         Return mHeaders.Count
      End Function

      Private Sub CloseGroups(ByVal fromGroup As Integer, ByVal values As Dictionary(Of String, Object))
         For g As Integer = mHeaders.Count - 1 To fromGroup Step -1
            If mOpen(g) Then
               If g < mFooters.Count Then FormatAndPlace(mFooters(g), values, -1)
               mOpen(g) = False
               For Each tb As TextBox In New List(Of TextBox)(mSums.Keys)
                  If tb.SummaryType = SummaryType.SubTotal AndAlso tb.SummaryRunning <> SummaryRunning.All AndAlso GroupIndex(tb) = g Then
                     mSums(tb) = 0D
                  End If
               Next
            End If
         Next
      End Sub

      Private Sub OpenGroups(ByVal fromGroup As Integer, ByVal values As Dictionary(Of String, Object))
         For g As Integer = fromGroup To mHeaders.Count - 1
            If mHeaders(g).NewPage AndAlso mPageHasBody Then BreakPage(g)
            mInstance(g) += 1
            mOpen(g) = True
            mStart(g) = mDocument.Pages.Count - 1
            MarkPage()
            FormatAndPlace(mHeaders(g), values, g)
         Next
      End Sub

      ''' <summary>Group a summary belongs to: its SummaryGroup, else the group of its footer; -1 for the report.</summary>
      Private Function GroupIndex(ByVal tb As TextBox) As Integer
         For g As Integer = 0 To mHeaders.Count - 1
            If String.Equals(mHeaders(g).Name, tb.SummaryGroup, StringComparison.OrdinalIgnoreCase) Then Return g
         Next
         Dim f As GroupFooter = TryCast(tb.Section, GroupFooter)
         If f IsNot Nothing AndAlso mFooters.IndexOf(f) < mHeaders.Count Then Return mFooters.IndexOf(f)
         Return -1
      End Function

      ''' <summary>Binds, formats and (when visible) lays a section out; startsGroup is the group a header opens.</summary>
      Private Sub FormatAndPlace(ByVal sec As Section, ByVal values As Dictionary(Of String, Object), ByVal startsGroup As Integer)
         If sec Is Nothing Then Return
         Bind(sec, values)
         sec.RaiseFormat()
         If Not sec.Visible Then Return
         Dim lines As List(Of String) = Render(sec)
         If lines.Count = 0 Then Return
         ' In this stub a page fills by counting text lines against a fixed 48 lines less the page
         ' footer. ActiveReports instead breaks pages by section heights in inches against the
         ' printable page size.
         If mPageHasBody AndAlso mPage.Count + lines.Count > LinesPerPage - mFooterLines Then
            BreakPage(If(startsGroup >= 0, startsGroup, mHeaders.Count))
            If startsGroup >= 0 Then mStart(startsGroup) = mDocument.Pages.Count - 1
            lines = Render(sec)
         End If
         mPage.AddRange(lines)
         mPageHasBody = True
         MarkPage()
      End Sub

      Private Sub BreakPage(ByVal repeatLimit As Integer)
         EndPage()
         StartPage(repeatLimit, New List(Of String)())
      End Sub

      ''' <summary>New page: leading lines, page header, then the open headers (outside repeatLimit) that repeat.</summary>
      Private Sub StartPage(ByVal repeatLimit As Integer, ByVal leading As List(Of String))
         mPage = New List(Of String)(leading)
         mDocument.Pages.Add(mPage)
         mPageHasBody = leading.Count > 0
         Dim ph As Section = FirstOf(GetType(PageHeader))
         If ph IsNot Nothing Then
            Bind(ph, Fields.Snapshot())
            ph.RaiseFormat()
            If ph.Visible Then mPage.AddRange(Render(ph))
         End If
         For g As Integer = 0 To repeatLimit - 1
            If mOpen(g) AndAlso mHeaders(g).RepeatOnPage AndAlso mHeaders(g).Visible Then mPage.AddRange(Render(mHeaders(g)))
         Next
         MarkPage()
      End Sub

      ''' <summary>Puts the page footer at the bottom of the current page.</summary>
      Private Sub EndPage()
         Dim pf As Section = FirstOf(GetType(PageFooter))
         If pf Is Nothing Then Return
         Bind(pf, Fields.Snapshot())
         pf.RaiseFormat()
         If Not pf.Visible Then Return
         Dim lines As List(Of String) = Render(pf)
         If lines.Count = 0 Then Return
         Do While mPage.Count < LinesPerPage - lines.Count
            mPage.Add("")
         Loop
         mPage.AddRange(lines)
      End Sub

      ''' <summary>Notes that each open group instance has the current page.</summary>
      Private Sub MarkPage()
         For g As Integer = 0 To mHeaders.Count - 1
            If mOpen(g) Then
               Dim key As String = g & ":" & mInstance(g)
               If Not mGroupPages.ContainsKey(key) Then mGroupPages(key) = New HashSet(Of Integer)()
               mGroupPages(key).Add(mDocument.Pages.Count - 1)
            End If
         Next
      End Sub

      ''' <summary>Fills bound text (fields, sums) before the section's Format event.</summary>
      Private Sub Bind(ByVal sec As Section, ByVal values As Dictionary(Of String, Object))
         For Each c As ARControl In sec.Controls.Items
            If TypeOf c Is TextBox Then
               Dim tb As TextBox = CType(c, TextBox)
               If mSums.ContainsKey(tb) Then
                  tb.Text = FormatValue(mSums(tb), tb.OutputFormat)
               ElseIf tb.SummaryType = SummaryType.None AndAlso Not String.IsNullOrEmpty(tb.DataField) AndAlso values.ContainsKey(tb.DataField) Then
                  tb.Text = FormatValue(values(tb.DataField), tb.OutputFormat)
               End If
            ElseIf TypeOf c Is Label Then
               Dim lb As Label = CType(c, Label)
               If Not String.IsNullOrEmpty(lb.DataField) AndAlso values.ContainsKey(lb.DataField) Then
                  lb.Text = FormatValue(values(lb.DataField), "")
               End If
            End If
         Next
      End Sub

      Private Shared Function Lookup(ByVal values As Dictionary(Of String, Object), ByVal name As String) As Object
         If String.IsNullOrEmpty(name) OrElse Not values.ContainsKey(name) Then Return Nothing
         Return values(name)
      End Function

      Private Shared Function FormatValue(ByVal value As Object, ByVal fmt As String) As String
         If value Is Nothing OrElse IsDBNull(value) Then Return ""
         If String.IsNullOrEmpty(fmt) Then Return CStr(value)
         If TypeOf value Is String Then
            Dim d As Decimal
            If Decimal.TryParse(CStr(value), NumberStyles.Number, CultureInfo.CurrentCulture, d) Then Return Strings.Format(d, fmt)
            Return CStr(value)
         End If
         Return Strings.Format(value, fmt)
      End Function

      ''' <summary>A field value as a number for a sum; formatted text such as "1,234" is parsed, anything else counts 0.</summary>
      Private Shared Function ToNumber(ByVal value As Object) As Decimal
         Dim d As Decimal
         If TypeOf value Is String Then
            If Decimal.TryParse(CStr(value), NumberStyles.Number, CultureInfo.CurrentCulture, d) Then Return d
            Return 0D
         End If
         If value IsNot Nothing AndAlso IsNumeric(value) Then Return CDec(value)
         Return 0D
      End Function

      ''' <summary>The section's visible controls as text lines: rows by Top, columns by Left.</summary>
      Private Function Render(ByVal sec As Section) As List(Of String)
         ' In this stub a section becomes plain text lines. Controls whose Top values lie within
         ' 0.01 inch share one line, overlapping text is pushed right, and section height and
         ' blank lines are dropped. ActiveReports instead draws each control at its own position
         ' within the section's height.
         Dim shown As New List(Of ARControl)()
         For Each c As ARControl In sec.Controls.Items
            If c.Visible Then shown.Add(c)
         Next
         shown = shown.OrderBy(Function(c) c.Top).ToList()
         Dim lines As New List(Of String)()
         Dim i As Integer = 0
         Do While i < shown.Count
            Dim row As New List(Of ARControl)()
            Dim rowTop As Single = shown(i).Top
            Do While i < shown.Count AndAlso shown(i).Top - rowTop < 0.01F
               row.Add(shown(i))
               i += 1
            Loop
            Dim sb As New StringBuilder()
            Dim col As Integer = 0
            For Each c As ARControl In row.OrderBy(Function(x) x.Left)
               Dim text As String = ControlText(c)
               If text = "" Then Continue For
               Dim w As Integer = DisplayWidth(text)
               Dim start As Integer = Cols(c.Left)
               If c.Alignment = "Right" Then
                  start += Math.Max(0, Cols(c.Width) - w)
               ElseIf c.Alignment = "Center" Then
                  start += Math.Max(0, (Cols(c.Width) - w) \ 2)
               End If
               If start > col Then
                  sb.Append(" "c, start - col)
                  col = start
               ElseIf col > 0 Then
                  sb.Append(" "c)
                  col += 1
               End If
               sb.Append(text)
               col += w
            Next
            Dim line As String = sb.ToString().TrimEnd()
            If line <> "" Then lines.Add(line)
         Loop
         Return lines
      End Function

      Private Function ControlText(ByVal c As ARControl) As String
         If TypeOf c Is Label Then Return If(CType(c, Label).Text, "")
         ' In this stub a Line control becomes a row of dashes as wide as its Width in columns.
         ' ActiveReports draws a graphic line between its end points.
         If TypeOf c Is Line Then Return New String("-"c, Math.Max(0, Cols(c.Width)))
         Dim tb As TextBox = CType(c, TextBox)
         If tb.SummaryType = SummaryType.PageCount Then Return PageCountText(tb)
         Return If(tb.Text, "")
      End Function

      ''' <summary>Page number now, or a placeholder for a page count that FillPageTotals replaces at the end.</summary>
      Private Function PageCountText(ByVal tb As TextBox) As String
         Dim page As Integer = mDocument.Pages.Count
         Dim g As Integer = GroupIndex(tb)
         If tb.SummaryRunning = SummaryRunning.All Then Return page.ToString()
         If tb.SummaryRunning = SummaryRunning.Group Then
            If g >= 0 Then Return (page - mStart(g)).ToString()
            Return page.ToString()
         End If
         Dim key As String = If(g >= 0, g & ":" & mInstance(g), "")
         If Not mTotalKeys.Contains(key) Then mTotalKeys.Add(key)
         Return New String(ChrW(&HE000 + mTotalKeys.IndexOf(key)), 4)
      End Function

      Private Sub FillPageTotals()
         For k As Integer = 0 To mTotalKeys.Count - 1
            Dim total As Integer = mDocument.Pages.Count
            If mTotalKeys(k) <> "" Then
               total = 1
               If mGroupPages.ContainsKey(mTotalKeys(k)) Then total = mGroupPages(mTotalKeys(k)).Count
            End If
            Dim token As New String(ChrW(&HE000 + k), 4)
            For Each page As List(Of String) In mDocument.Pages
               For l As Integer = 0 To page.Count - 1
                  page(l) = page(l).Replace(token, total.ToString().PadLeft(4))
               Next
            Next
         Next
      End Sub

      Private Shared Function Cols(ByVal inches As Single) As Integer
         Return CInt(Math.Round(inches * CharsPerInch))
      End Function

      ''' <summary>Columns a text takes: half-width characters 1, others 2.</summary>
      Friend Shared Function DisplayWidth(ByVal s As String) As Integer
         Dim w As Integer = 0
         For Each ch As Char In s
            Dim code As Integer = AscW(ch) And &HFFFF
            If code < &H80 OrElse (code >= &HFF61 AndAlso code <= &HFF9F) OrElse (code >= &HE000 AndAlso code <= &HF8FF) Then
               w += 1
            Else
               w += 2
            End If
         Next
         Return w
      End Function

   End Class

   Public Class Field
      Public Property Value As Object
   End Class

   ''' <summary>The report's unbound fields, by name.</summary>
   Public Class FieldCollection
      Private ReadOnly mItems As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)

      Public Sub Add(ByVal name As String)
         If Not mItems.ContainsKey(name) Then mItems.Add(name, New Field())
      End Sub

      Default Public ReadOnly Property Item(ByVal name As String) As Field
         Get
            Dim f As Field = Nothing
            If mItems.TryGetValue(name, f) Then Return f
            Throw New ArgumentException("No field named " & name & " (add it in DataInitialize)")
         End Get
      End Property

      Friend Function Snapshot() As Dictionary(Of String, Object)
         Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
         For Each kv As KeyValuePair(Of String, Field) In mItems
            values(kv.Key) = kv.Value.Value
         Next
         Return values
      End Function
   End Class

End Namespace
