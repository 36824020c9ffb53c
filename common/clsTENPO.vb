Imports System.Data.OracleClient

Namespace clsTENPO

   ''' <summary>The store master (TENPO): the name of one store.</summary>
   Public Class mclsTENPO

      Public mcnnMate As OracleConnection
      Public mobjcommDB As clsCommDB.mclsCommDB

      Public mintKAISYA As Integer
      Public mintCD As Integer
      Public mstrTENPO_Name As String = ""

      ''' <summary>Reads the store mintKAISYA / mintCD into mstrTENPO_Name; False when there is none.</summary>
      Public Function fncTENPO_Check() As Boolean
         mstrTENPO_Name = ""
         Dim row As DataRow = fncRow_Get(mcnnMate, "SELECT NAME FROM TENPO WHERE KAISYA = :KAISYA AND CD = :CD", "KAISYA", mintKAISYA, "CD", mintCD)
         If row Is Nothing Then Return False
         mstrTENPO_Name = row("NAME").ToString()
         Return True
      End Function

   End Class

End Namespace
