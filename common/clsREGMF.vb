Imports System.Data.OracleClient

Namespace clsREGMF

   ''' <summary>The register master: MT2145 only hands it the connection and the common class.</summary>
   Public Class mclsREGMF

      Public mcnnMate As OracleConnection
      Public mobjcommDB As clsCommDB.mclsCommDB

   End Class

End Namespace
