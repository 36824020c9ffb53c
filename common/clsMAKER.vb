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
         Using cmd As New OracleCommand("SELECT NAME FROM MAKER WHERE KAISYA = :KAISYA AND CD = :CD", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mintKaisya)
            cmd.Parameters.AddWithValue("CD", mintCd)
            Using rdr As OracleDataReader = cmd.ExecuteReader()
               If rdr.Read() Then
                  mstrMaker_Name = rdr("NAME").ToString()
                  Return True
               End If
            End Using
         End Using
         Return False
      End Function

   End Class

End Namespace
