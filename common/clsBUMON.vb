Imports System.Data.OracleClient

Namespace clsBUMON

   ''' <summary>The department master (BUMON): the name of one department, or its row with the group above it (GRUP).</summary>
   Public Class mclsBUMON

      ''' <summary>One department row.</summary>
      Public Structure 部門項目
         Public mintKAISYA As Integer
         Public mintCD As Integer
         Public mstrNAME As String
         Public mintGRUP As Integer
      End Structure

      Public mcnnMate As OracleConnection
      Public mobjcommDB As clsCommDB.mclsCommDB

      Public mintKaisya As Integer
      Public mintCd As Integer
      Public mstrBumon_Name As String = ""

      Public mudtBUMON(0) As 部門項目

      ''' <summary>Reads the department mintKaisya / mintCd into mstrBumon_Name; False when there is none.</summary>
      Public Function fncBumon_Check() As Boolean
         mstrBumon_Name = ""
         Using cmd As New OracleCommand("SELECT NAME FROM BUMON WHERE KAISYA = :KAISYA AND CD = :CD", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mintKaisya)
            cmd.Parameters.AddWithValue("CD", mintCd)
            Using rdr As OracleDataReader = cmd.ExecuteReader()
               If rdr.Read() Then
                  mstrBumon_Name = rdr("NAME").ToString()
                  Return True
               End If
            End Using
         End Using
         Return False
      End Function

      ''' <summary>Empties mudtBUMON(0).</summary>
      Public Sub sub部門_Clear_All()
         ReDim mudtBUMON(0)
         mudtBUMON(0).mstrNAME = ""
      End Sub

      ''' <summary>Fills mudtBUMON(0) from its keys mintKAISYA / mintCD; False when there is no such row.</summary>
      Public Function fnc部門_get() As Boolean
         Using cmd As New OracleCommand("SELECT NAME, COALESCE(GRUP, 0) AS GRUP FROM BUMON WHERE KAISYA = :KAISYA AND CD = :CD", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mudtBUMON(0).mintKAISYA)
            cmd.Parameters.AddWithValue("CD", mudtBUMON(0).mintCD)
            Using rdr As OracleDataReader = cmd.ExecuteReader()
               If rdr.Read() Then
                  mudtBUMON(0).mstrNAME = rdr("NAME").ToString()
                  mudtBUMON(0).mintGRUP = CInt(rdr("GRUP"))
                  Return True
               End If
            End Using
         End Using
         Return False
      End Function

   End Class

End Namespace
