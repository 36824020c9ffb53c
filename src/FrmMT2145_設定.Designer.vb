<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMT2145_設定
   Inherits System.Windows.Forms.Form

   <System.Diagnostics.DebuggerNonUserCode()> _
   Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing AndAlso components IsNot Nothing Then
         components.Dispose()
      End If
      MyBase.Dispose(disposing)
   End Sub

   Private components As System.ComponentModel.IContainer

   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
      Me.lblプリンター = New System.Windows.Forms.Label
      Me.cmbプリンター = New System.Windows.Forms.ComboBox
      Me.btnOK = New System.Windows.Forms.Button
      Me.btnCancel = New System.Windows.Forms.Button
      Me.SuspendLayout()
      '
      'lblプリンター
      '
      Me.lblプリンター.AutoSize = True
      Me.lblプリンター.Location = New System.Drawing.Point(12, 18)
      Me.lblプリンター.Name = "lblプリンター"
      Me.lblプリンター.Text = "プリンター:"
      '
      'cmbプリンター
      '
      Me.cmbプリンター.Location = New System.Drawing.Point(90, 14)
      Me.cmbプリンター.Name = "cmbプリンター"
      Me.cmbプリンター.Size = New System.Drawing.Size(280, 20)
      Me.cmbプリンター.TabIndex = 0
      '
      'btnOK
      '
      Me.btnOK.Location = New System.Drawing.Point(214, 50)
      Me.btnOK.Name = "btnOK"
      Me.btnOK.Size = New System.Drawing.Size(75, 26)
      Me.btnOK.TabIndex = 1
      Me.btnOK.Text = "OK"
      '
      'btnCancel
      '
      Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.btnCancel.Location = New System.Drawing.Point(295, 50)
      Me.btnCancel.Name = "btnCancel"
      Me.btnCancel.Size = New System.Drawing.Size(75, 26)
      Me.btnCancel.TabIndex = 2
      Me.btnCancel.Text = "キャンセル"
      '
      'FrmMT2145_設定
      '
      Me.AcceptButton = Me.btnOK
      Me.CancelButton = Me.btnCancel
      Me.ClientSize = New System.Drawing.Size(384, 88)
      Me.Controls.Add(Me.lblプリンター)
      Me.Controls.Add(Me.cmbプリンター)
      Me.Controls.Add(Me.btnOK)
      Me.Controls.Add(Me.btnCancel)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "FrmMT2145_設定"
      Me.ShowInTaskbar = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "設定"
      Me.ResumeLayout(False)
      Me.PerformLayout()

   End Sub
   Friend WithEvents lblプリンター As System.Windows.Forms.Label
   Friend WithEvents cmbプリンター As System.Windows.Forms.ComboBox
   Friend WithEvents btnOK As System.Windows.Forms.Button
   Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
