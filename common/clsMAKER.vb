Imports System.Data.OracleClient

Namespace clsMAKER

   ''' <summary>The maker master (MAKER): the name of one maker.</summary>
   Public Class mclsMAKER

      Public mcnnMate As OracleConnection
      Public mobjcommDB As clsCommDB.mclsCommDB

      Public mintKaisya As Integer
      Public mintCd As Integer
      Public mstrMaker_Name As String = ""

      ''' <summary>Reads the maker mintKaisya / mintCd into mstrMaker_Name; False when there is none.</summary>
      Public Function fncMaker_Check() As Boolean
         mstrMaker_Name = ""
         Dim row As DataRow = fncRow_Get(mcnnMate, "SELECT NAME FROM MAKER WHERE KAISYA = :KAISYA AND CD = :CD", "KAISYA", mintKaisya, "CD", mintCd)
         If row Is Nothing Then Return False
         mstrMaker_Name = row("NAME").ToString()
         Return True
      End Function

   End Class

End Namespace
