Imports System.Data.OracleClient

Namespace frmMASTER_GET

   ''' <summary>The suite's master search form: MT2145 only hands it the connection.</summary>
   Public Class mfrmMASTER_GET
      Inherits System.Windows.Forms.Form

      Public mcnnMate As OracleConnection

   End Class

End Namespace
