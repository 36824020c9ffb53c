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
         Using cmd As New OracleCommand("SELECT NAME FROM TENPO WHERE KAISYA = :KAISYA AND CD = :CD", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mintKAISYA)
            cmd.Parameters.AddWithValue("CD", mintCD)
            Using rdr As OracleDataReader = cmd.ExecuteReader()
               If rdr.Read() Then
                  mstrTENPO_Name = rdr("NAME").ToString()
                  Return True
               End If
            End Using
         End Using
         Return False
      End Function

   End Class

End Namespace
