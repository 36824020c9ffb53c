Imports System.Data.OracleClient

Namespace clsBUNRI

   ''' <summary>The category master (BUNRI): the name of one category, or its row with the group above it (GRUP).</summary>
   Public Class mclsBUNRI

      ''' <summary>One category row.</summary>
      Public Structure 分類項目
         Public mintKAISYA As Integer
         Public mintCD As Integer
         Public mstrNAME As String
         Public mintGRUP As Integer
      End Structure

      Public mcnnMate As OracleConnection
      Public mobjcommDB As clsCommDB.mclsCommDB

      Public mintKAISYA As Integer
      Public mintCD As Integer
      Public mstrBUNRI_Name As String = ""

      Public mudtBUNRI(0) As 分類項目

      ''' <summary>Reads the category mintKAISYA / mintCD into mstrBUNRI_Name; False when there is none.</summary>
      Public Function fncBUNRI_Check() As Boolean
         mstrBUNRI_Name = ""
         Dim row As DataRow = fncRow_Get(mcnnMate, "SELECT NAME FROM BUNRI WHERE KAISYA = :KAISYA AND CD = :CD", "KAISYA", mintKAISYA, "CD", mintCD)
         If row Is Nothing Then Return False
         mstrBUNRI_Name = row("NAME").ToString()
         Return True
      End Function

      ''' <summary>Empties mudtBUNRI(0).</summary>
      Public Sub sub分類_Clear_All()
         ReDim mudtBUNRI(0)
         mudtBUNRI(0).mstrNAME = ""
      End Sub

      ''' <summary>Fills mudtBUNRI(0) from its keys mintKAISYA / mintCD; False when there is no such row.</summary>
      Public Function fnc分類_get() As Boolean
         Dim row As DataRow = fncRow_Get(mcnnMate, "SELECT NAME, COALESCE(GRUP, 0) AS GRUP FROM BUNRI WHERE KAISYA = :KAISYA AND CD = :CD", "KAISYA", mudtBUNRI(0).mintKAISYA, "CD", mudtBUNRI(0).mintCD)
         If row Is Nothing Then Return False
         mudtBUNRI(0).mstrNAME = row("NAME").ToString()
         mudtBUNRI(0).mintGRUP = CInt(row("GRUP"))
         Return True
      End Function

   End Class

End Namespace
