Imports System.Data.OracleClient

Namespace clsTANTO

   ''' <summary>The staff master: MT2145 only hands it the connection and the common class.</summary>
   Public Class mclsTANTO

      Public mcnnMate As OracleConnection
      Public mobjcommDB As clsCommDB.mclsCommDB

   End Class

End Namespace
