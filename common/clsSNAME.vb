Imports System.Data.OracleClient

Namespace clsSNAME

   ''' <summary>The その他名 master (SNAME): names and values kept under a main and a sub code.</summary>
   Public Class mclsSNAME

      ''' <summary>One その他名 row.</summary>
      Public Structure その他名項目
         Public mintKAISYA As Integer
         Public mintMAIN As Integer
         Public mlngSUB As Long
         Public mstrNAME As String
         Public mdecVALUE1 As Decimal
      End Structure

      Public mcnnMate As OracleConnection
      Public mobjcommDB As clsCommDB.mclsCommDB

      Public mintKaisya As Integer
      Public mintMain As Integer
      Public mlngSub As Long
      Public mstrSname_Name As String = ""

      Public mudtSNAME(0) As その他名項目

      ''' <summary>Reads the name of mintKaisya / mintMain / mlngSub into mstrSname_Name; False when there is none.</summary>
      Public Function fncSname_Check() As Boolean
         mstrSname_Name = ""
         Dim row As DataRow = fncRow_Get(mcnnMate, "SELECT NAME FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN AND SUB = :SUB", "KAISYA", mintKaisya, "MAIN", mintMain, "SUB", mlngSub)
         If row Is Nothing Then Return False
         mstrSname_Name = row("NAME").ToString()
         Return True
      End Function

      ''' <summary>Fills mudtSNAME(0) from its keys mintKAISYA / mintMAIN / mlngSUB; False when there is no such row.</summary>
      Public Function fncその他名_get() As Boolean
         Dim row As DataRow = fncRow_Get(mcnnMate, "SELECT NAME, COALESCE(VALUE1, 0) AS VALUE1 FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN AND SUB = :SUB", "KAISYA", mudtSNAME(0).mintKAISYA, "MAIN", mudtSNAME(0).mintMAIN, "SUB", mudtSNAME(0).mlngSUB)
         If row Is Nothing Then Return False
         mudtSNAME(0).mstrNAME = row("NAME").ToString()
         mudtSNAME(0).mdecVALUE1 = CDec(row("VALUE1"))
         Return True
      End Function

   End Class

End Namespace
