Imports System.Data.OracleClient

Namespace clsKMF

   ''' <summary>The KMF master: MT2145 only hands it the connection and the common class.</summary>
   Public Class mclsKMF

      Public mcnnMate As OracleConnection
      Public mobjcommDB As clsCommDB.mclsCommDB

   End Class

End Namespace
