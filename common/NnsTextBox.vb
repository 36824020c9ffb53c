Namespace NnsTextBox

   ''' <summary>The suite's entry box. The print-range dialog needs nothing beyond a TextBox.</summary>
   Public Class NnsTextBox
      Inherits System.Windows.Forms.TextBox

   End Class

End Namespace
