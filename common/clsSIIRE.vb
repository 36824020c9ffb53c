Imports System.Data.OracleClient

Namespace clsSIIRE

   ''' <summary>The supplier master: MT2145 only hands it the connection and the common class.</summary>
   Public Class mclsSIIRE

      Public mcnnMate As OracleConnection
      Public mobjcommDB As clsCommDB.mclsCommDB

   End Class

End Namespace
