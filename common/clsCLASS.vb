Imports System.Data.OracleClient

Namespace clsCLASS

   ''' <summary>The class master (CLASS): the name of one class.</summary>
   Public Class mclsCLASS

      Public mcnnMate As OracleConnection
      Public mobjcommDB As clsCommDB.mclsCommDB

      Public mintKaisya As Integer
      Public mintCd As Integer
      Public mstrClass_Name As String = ""

      ''' <summary>Reads the class mintKaisya / mintCd into mstrClass_Name; False when there is none.</summary>
      Public Function fncClass_Check() As Boolean
         mstrClass_Name = ""
         Dim row As DataRow = fncRow_Get(mcnnMate, "SELECT NAME FROM CLASS WHERE KAISYA = :KAISYA AND CD = :CD", "KAISYA", mintKaisya, "CD", mintCd)
         If row Is Nothing Then Return False
         mstrClass_Name = row("NAME").ToString()
         Return True
      End Function

   End Class

End Namespace
