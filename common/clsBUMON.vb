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
         Dim row As DataRow = fncRow_Get(mcnnMate, "SELECT NAME FROM BUMON WHERE KAISYA = :KAISYA AND CD = :CD", "KAISYA", mintKaisya, "CD", mintCd)
         If row Is Nothing Then Return False
         mstrBumon_Name = row("NAME").ToString()
         Return True
      End Function

      ''' <summary>Empties mudtBUMON(0).</summary>
      Public Sub sub部門_Clear_All()
         ReDim mudtBUMON(0)
         mudtBUMON(0).mstrNAME = ""
      End Sub

      ''' <summary>Fills mudtBUMON(0) from its keys mintKAISYA / mintCD; False when there is no such row.</summary>
      Public Function fnc部門_get() As Boolean
         Dim row As DataRow = fncRow_Get(mcnnMate, "SELECT NAME, COALESCE(GRUP, 0) AS GRUP FROM BUMON WHERE KAISYA = :KAISYA AND CD = :CD", "KAISYA", mudtBUMON(0).mintKAISYA, "CD", mudtBUMON(0).mintCD)
         If row Is Nothing Then Return False
         mudtBUMON(0).mstrNAME = row("NAME").ToString()
         mudtBUMON(0).mintGRUP = CInt(row("GRUP"))
         Return True
      End Function

   End Class

End Namespace
