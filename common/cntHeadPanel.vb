Namespace cntHeadPanel

   ''' <summary>
   ''' The screen header: title (0), user (1), version (2), store / terminal / staff captions and
   ''' values (3–8) and the printer name (11). mcntHP_Disp shows what mcntHP_NAME holds.
   ''' </summary>
   Public Class cntHeadPanel
      Inherits System.Windows.Forms.UserControl

      ''' <summary>
      ''' There are twelve slots (0–11). mcntHP_Disp never shows slots 9 and 10.
      ''' </summary>
      Public mcntHP_NAME(11) As String

      Private ReadOnly lblTitle As New Label
      Private ReadOnly lblUser As New Label
      Private ReadOnly lblVer As New Label
      Private ReadOnly lblInfo As New Label
      Private ReadOnly lblPrinter As New Label

      Public Sub New()
         Me.Size = New Size(1040, 96)
         Me.BackColor = Color.FromArgb(220, 230, 245)
         lblTitle.Font = New Font(Me.Font.FontFamily, 18, FontStyle.Bold)
         lblTitle.TextAlign = ContentAlignment.MiddleCenter
         lblTitle.SetBounds(0, 6, 1040, 40)
         ' Because of these anchors, the title stretches with the panel's width and the version
         ' stays on the right edge.
         lblTitle.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
         lblUser.SetBounds(12, 56, 300, 20)
         lblInfo.SetBounds(320, 56, 400, 20)
         lblPrinter.SetBounds(12, 76, 500, 18)
         lblVer.SetBounds(840, 56, 190, 20)
         lblVer.TextAlign = ContentAlignment.TopRight
         lblVer.Anchor = AnchorStyles.Top Or AnchorStyles.Right
         Me.Controls.AddRange(New Control() {lblTitle, lblUser, lblVer, lblInfo, lblPrinter})
         ' The slots are cleared here but not shown until mcntHP_Disp is called.
         mcntHP_Init()
      End Sub

      ''' <summary>Clears every slot.</summary>
      Public Sub mcntHP_Init()
         For intI = 0 To 11
            mcntHP_NAME(intI) = ""
         Next
      End Sub

      ''' <summary>Shows the slots.</summary>
      Public Sub mcntHP_Disp()
         lblTitle.Text = mcntHP_NAME(0)
         lblUser.Text = mcntHP_NAME(1)
         lblVer.Text = mcntHP_NAME(2)
         ' Each caption is joined to its value with one space, and the pairs are separated by
         ' three spaces. Empty slots still leave their spaces, so the line is blank text rather
         ' than empty.
         lblInfo.Text = mcntHP_NAME(3) & " " & mcntHP_NAME(4) & "   " & mcntHP_NAME(5) & " " & mcntHP_NAME(6) & "   " & mcntHP_NAME(7) & " " & mcntHP_NAME(8)
         ' With no printer name the line stays empty instead of showing the caption alone.
         lblPrinter.Text = If(mcntHP_NAME(11) = "", "", "プリンター: " & mcntHP_NAME(11))
      End Sub

   End Class

End Namespace
