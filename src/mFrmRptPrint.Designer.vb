<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mFrmRptPrint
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
      Me.viewer = New DataDynamics.ActiveReports.Viewer.Viewer
      Me.SuspendLayout()
      '
      'viewer
      '
      Me.viewer.Dock = System.Windows.Forms.DockStyle.Fill
      Me.viewer.Name = "viewer"
      '
      'mFrmRptPrint
      '
      Me.ClientSize = New System.Drawing.Size(1000, 680)
      Me.Controls.Add(Me.viewer)
      Me.Name = "mFrmRptPrint"
      Me.ShowInTaskbar = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      Me.ResumeLayout(False)

   End Sub
   Friend WithEvents viewer As DataDynamics.ActiveReports.Viewer.Viewer
End Class
