Imports System.Data.OracleClient

Namespace clsDBNRI

   ''' <summary>The major category master: MT2145 only hands it the connection and the common class.</summary>
   Public Class mclsDBNRI

      Public mcnnMate As OracleConnection
      Public mobjcommDB As clsCommDB.mclsCommDB

   End Class

End Namespace
