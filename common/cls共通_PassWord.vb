Namespace cls共通

   ''' <summary>The small dialog that takes a staff code: OK with one to five digits, or Cancel.</summary>
   Public Class mFrmPassWord
      Inherits System.Windows.Forms.Form

      Private ReadOnly txtCode As New TextBox
      Private WithEvents btnOK As New Button
      Private ReadOnly btnCancel As New Button

      ''' <summary>
      ''' Cancel gets a DialogResult here, so a click on it closes the modal dialog by itself, while
      ''' OK has none and its Click handler decides whether the dialog closes.
      ''' </summary>
      Public Sub New()
         Me.Text = "担当者"
         Me.FormBorderStyle = FormBorderStyle.FixedDialog
         Me.StartPosition = FormStartPosition.CenterParent
         Me.MaximizeBox = False
         Me.MinimizeBox = False
         Me.ShowInTaskbar = False
         Me.ClientSize = New Size(260, 100)

         Dim lbl As New Label
         lbl.Text = "担当者コード:"
         lbl.SetBounds(12, 18, 100, 20)
         txtCode.SetBounds(116, 15, 80, 23)
         ' MaxLength only limits what the user types; a value over five digits given through
         ' mlng担当者 still lands in the box, and OK then rejects it.
         txtCode.MaxLength = 5
         btnOK.Text = "OK"
         btnOK.SetBounds(70, 60, 80, 28)
         btnCancel.Text = "キャンセル"
         btnCancel.SetBounds(160, 60, 88, 28)
         btnCancel.DialogResult = DialogResult.Cancel
         Me.Controls.AddRange(New Control() {lbl, txtCode, btnOK, btnCancel})
         Me.AcceptButton = btnOK
         Me.CancelButton = btnCancel
      End Sub

      ''' <summary>The staff code typed (0 when the box holds no number).</summary>
      Public Property mlng担当者() As Long
         Get
            Dim lng As Long
            ' When the text does not parse, TryParse leaves lng at 0, so "12a" or an empty box
            ' reads as 0.
            Long.TryParse(txtCode.Text.Trim(), lng)
            Return lng
         End Get
         Set(ByVal value As Long)
            txtCode.Text = CStr(value)
         End Set
      End Property

      Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
         Dim str As String = txtCode.Text.Trim()
         ' The text is trimmed first, so " 007 " passes this check and mlng担当者 then gives 7.
         If str.Length = 0 OrElse str.Length > 5 OrElse Not IsDigits(str) Then
            txtCode.Focus()
            txtCode.SelectAll()
            Exit Sub
         End If
         Me.DialogResult = DialogResult.OK
      End Sub

      ''' <summary>
      ''' Only the ASCII digits 0–9 pass; full-width digits and signs make OK refocus the box.
      ''' </summary>
      Private Shared Function IsDigits(ByVal str As String) As Boolean
         For Each c As Char In str
            If c < "0"c OrElse c > "9"c Then Return False
         Next
         Return True
      End Function

   End Class

End Namespace
