Namespace cntFkeyPanel

   ''' <summary>
   ''' The function key panel: the message line, a progress bar and the key buttons 1–24
   ''' (F1–F12 in the top row, Shift+F1–F12 below). A click on an enabled button raises FkeyClick.
   ''' </summary>
   Public Class cntFkeyPanel
      Inherits System.Windows.Forms.UserControl

      ''' <summary>
      ''' Each array has 25 slots (0–24). Slot intI drives button intI, and slot 0 has no button.
      ''' </summary>
      Public mcntFPintF_FUNC(24) As Boolean
      Public mcntFPstrL_NAME(24) As String
      Public mcntFPstrB_NAME(24) As String
      Public mcntFPcolBColor(24) As Color
      Public mcntFPcolFColor(24) As Color
      Public mcntFPstrMsg As String = ""
      ''' <summary>(0) = maximum, (1) = value.</summary>
      Public mcntFPintPbar(1) As Integer

      ''' <summary>Button intKey (1–24) was clicked.</summary>
      Public Event FkeyClick(ByVal intKey As Integer)

      Private ReadOnly lblMsg As New Label
      Private ReadOnly pbr As New ProgressBar
      Private ReadOnly btnKey(24) As Button

      Public Sub New()
         Me.Height = 100
         ' The panel and every key have CausesValidation False, so clicking a key does not run the
         ' Validating events of the control that holds focus.
         Me.CausesValidation = False
         lblMsg.SetBounds(4, 2, 1030, 22)
         lblMsg.BorderStyle = BorderStyle.Fixed3D
         lblMsg.TextAlign = ContentAlignment.MiddleLeft
         lblMsg.ForeColor = Color.Blue
         pbr.SetBounds(4, 27, 1030, 12)
         Me.Controls.Add(lblMsg)
         Me.Controls.Add(pbr)
         For intI = 1 To 24
            btnKey(intI) = New Button
            With btnKey(intI)
               ' Keys 1–12 go in the top row and 13–24 below, 86 pixels apart. For example, key 13
               ' gives column (12 Mod 12) = 0, which is x 4, y 71.
               .SetBounds(4 + ((intI - 1) Mod 12) * 86, If(intI <= 12, 42, 71), 84, 28)
               ' btnKey_Click reads the key number back from the Tag.
               .Tag = intI
               .TabStop = False
               .CausesValidation = False
               .UseVisualStyleBackColor = False
               AddHandler .Click, AddressOf btnKey_Click
            End With
            Me.Controls.Add(btnKey(intI))
         Next
         ' Only the arrays are reset here. The buttons show nothing until cntsubFP_Disp(1) is
         ' called.
         mcntFP_Init()
      End Sub

      ''' <summary>Clears the keys, the message and the progress bar.</summary>
      Public Sub mcntFP_Init()
         For intI = 0 To 24
            mcntFPintF_FUNC(intI) = False
            mcntFPstrL_NAME(intI) = ""
            mcntFPstrB_NAME(intI) = ""
            mcntFPcolBColor(intI) = SystemColors.Control
            mcntFPcolFColor(intI) = SystemColors.ControlText
         Next
         mcntFPstrMsg = ""
         mcntFPintPbar(0) = 0
         mcntFPintPbar(1) = 0
      End Sub

      ''' <summary>1 draws the buttons, 5 shows the message, 6 shows the progress bar.</summary>
      Public Sub cntsubFP_Disp(ByVal intMode As Integer)
         Select Case intMode
            Case 1
               For intI = 1 To 24
                  With btnKey(intI)
                     .Text = (mcntFPstrL_NAME(intI) & " " & mcntFPstrB_NAME(intI)).Trim()
                     .Enabled = mcntFPintF_FUNC(intI)
                     ' An unset (Empty) colour falls back to the system colour.
                     .BackColor = If(mcntFPcolBColor(intI).IsEmpty, SystemColors.Control, mcntFPcolBColor(intI))
                     .ForeColor = If(mcntFPcolFColor(intI).IsEmpty, SystemColors.ControlText, mcntFPcolFColor(intI))
                  End With
               Next
            Case 5
               lblMsg.Text = mcntFPstrMsg
               ' Refresh paints at once, so the text shows during long work that does not pump
               ' messages.
               lblMsg.Refresh()
            Case 6
               ' The maximum is kept at 0 or above, and the value is clamped into 0..maximum. For
               ' example, with maximum 100 and value 150 the bar shows 100, and a negative value
               ' shows 0.
               Dim intMax As Integer = Math.Max(mcntFPintPbar(0), 0)
               pbr.Maximum = intMax
               pbr.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), intMax)
               pbr.Refresh()
         End Select
      End Sub

      Private Sub btnKey_Click(ByVal sender As Object, ByVal e As EventArgs)
         Dim intKey As Integer = CInt(CType(sender, Button).Tag)
         ' The flag is checked again at click time. A key whose flag was cleared without a new
         ' cntsubFP_Disp(1) still looks enabled, but its click raises nothing.
         If mcntFPintF_FUNC(intKey) Then
            RaiseEvent FkeyClick(intKey)
         End If
      End Sub

   End Class

End Namespace
