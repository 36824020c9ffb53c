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
         Using cmd As New OracleCommand("SELECT NAME FROM CLASS WHERE KAISYA = :KAISYA AND CD = :CD", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mintKaisya)
            cmd.Parameters.AddWithValue("CD", mintCd)
            Using rdr As OracleDataReader = cmd.ExecuteReader()
               If rdr.Read() Then
                  mstrClass_Name = rdr("NAME").ToString()
                  Return True
               End If
            End Using
         End Using
         Return False
      End Function

   End Class

End Namespace
